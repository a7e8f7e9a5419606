Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Declares no operations of its own; all of them come from R_IServicebase over ACM00104DTO.
''' </summary>
<ServiceContract()>
Public Interface IACM00104Service
    Inherits R_IServicebase(Of ACM00100Back.ACM00104DTO)

End Interface
