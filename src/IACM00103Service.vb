Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Declares no operations of its own; all of them come from R_IServicebase over ACM00103DTO.
''' </summary>
<ServiceContract()>
Public Interface IACM00103Service
    Inherits R_IServicebase(Of ACM00100Back.ACM00103DTO)

End Interface
