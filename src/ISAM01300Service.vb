Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Inherited operations only; SAM01300 streaming is in ISAM01300StreamingService.
''' </summary>
<ServiceContract()>
Public Interface ISAM01300Service
    Inherits R_IServicebase(Of SAM01300Back.SAM01300DTO)

End Interface
