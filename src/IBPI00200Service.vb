Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' The contract consists solely of R_IServicebase operations for BPI00200DTO.
''' </summary>
<ServiceContract()>
Public Interface IBPI00200Service
    Inherits R_IServicebase(Of BPI00200Back.BPI00200DTO)

End Interface
