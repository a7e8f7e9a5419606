Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Nothing is declared here; R_IServicebase over OSM00100DTO defines every operation.
''' </summary>
<ServiceContract()>
Public Interface IOSM00100Service
    Inherits R_IServicebase(Of OSM00100Back.OSM00100DTO)

End Interface
