Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Declares no members; R_IServicebase over BPM00500DTO defines the contract.
''' </summary>
<ServiceContract()>
Public Interface IBPM00500Service
    Inherits R_IServicebase(Of BPM00500Back.BPM00500DTO)

End Interface
