Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Only R_IServicebase operations, with BPM00300DTO as their entity type.
''' </summary>
<ServiceContract()>
Public Interface IBPM00300Service
    Inherits R_IServicebase(Of BPM00300Back.BPM00300DTO)

End Interface
