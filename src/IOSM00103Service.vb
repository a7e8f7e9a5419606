Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' The entity OSM00103DTO comes from OSM00100Back; no operations are added.
''' </summary>
<ServiceContract()>
Public Interface IOSM00103Service
    Inherits R_IServicebase(Of OSM00100Back.OSM00103DTO)

End Interface
