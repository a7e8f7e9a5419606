Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Declares nothing; R_IServicebase over PAM00100DTO makes up the contract.
''' </summary>
<ServiceContract()>
Public Interface IPAM00100Service
    Inherits R_IServicebase(Of PAM00100Back.PAM00100DTO)

End Interface
