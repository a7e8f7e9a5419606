Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' The entity PAM00202DTO comes from PAM00200Back; nothing is declared here.
''' </summary>
<ServiceContract()>
Public Interface IPAM00202Service
    Inherits R_IServicebase(Of PAM00200Back.PAM00202DTO)

End Interface
