Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' All operations are inherited for SAM02700DTO; streaming is in ISAM02700StreamingService.
''' </summary>
<ServiceContract()>
Public Interface ISAM02700Service
    Inherits R_IServicebase(Of SAM02700Back.SAM02700DTO)

End Interface
