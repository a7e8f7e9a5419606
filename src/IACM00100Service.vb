Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Declares no operations of its own; all of them come from R_IServicebase over ACM00100DTO.
''' </summary>
<ServiceContract()>
Public Interface IACM00100Service
    Inherits R_IServicebase(Of ACM00100Back.ACM00100DTO)

End Interface
