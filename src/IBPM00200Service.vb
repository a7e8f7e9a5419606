Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' No added operations; R_IServicebase over BPM00200DTO supplies every one.
''' </summary>
<ServiceContract()>
Public Interface IBPM00200Service
    Inherits R_IServicebase(Of BPM00200Back.BPM00200DTO)

End Interface
