Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' R_IServicebase over OSI00100DTO is the whole contract; nothing is added.
''' </summary>
<ServiceContract()>
Public Interface IOSI00100Service
    Inherits R_IServicebase(Of OSI00100Back.OSI00100DTO)

End Interface
