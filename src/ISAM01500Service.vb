Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Inherited operations only; streaming for SAM01500 is in ISAM01500StreamingService.
''' </summary>
<ServiceContract()>
Public Interface ISAM01500Service
    Inherits R_IServicebase(Of SAM01500Back.SAM01500DTO)

End Interface
