Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Empty body, so the contract is exactly R_IServicebase for BPI00100DTO.
''' </summary>
<ServiceContract()>
Public Interface IBPI00100Service
    Inherits R_IServicebase(Of BPI00100Back.BPI00100DTO)

End Interface
