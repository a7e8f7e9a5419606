Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Declares no operations of its own; all of them come from R_IServicebase over ACM00102DTO.
''' </summary>
<ServiceContract()>
Public Interface IACM00102Service
    Inherits R_IServicebase(Of ACM00100Back.ACM00102DTO)

End Interface
