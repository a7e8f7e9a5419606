Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Same as IPAM00101Service except that it is typed by PAM00102DTO.
''' </summary>
<ServiceContract()>
Public Interface IPAM00102Service
    Inherits R_IServicebase(Of PAM00100Back.PAM00102DTO)

End Interface
