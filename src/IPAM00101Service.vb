Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' The entity PAM00101DTO lives in PAM00100Back; all operations are inherited.
''' </summary>
<ServiceContract()>
Public Interface IPAM00101Service
    Inherits R_IServicebase(Of PAM00100Back.PAM00101DTO)

End Interface
