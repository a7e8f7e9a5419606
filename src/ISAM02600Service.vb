Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' All operations are inherited for SAM02600DTO; streaming is in ISAM02600StreamingService.
''' </summary>
<ServiceContract()>
Public Interface ISAM02600Service
    Inherits R_IServicebase(Of SAM02600Back.SAM02600DTO)

End Interface
