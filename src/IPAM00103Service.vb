Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Inherited operations only, typed by PAM00103DTO from PAM00100Back.
''' </summary>
<ServiceContract()>
Public Interface IPAM00103Service
    Inherits R_IServicebase(Of PAM00100Back.PAM00103DTO)

End Interface
