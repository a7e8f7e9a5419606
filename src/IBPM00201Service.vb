Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Inherits everything from R_IServicebase; its DTO lives in BPM00200Back.
''' </summary>
<ServiceContract()>
Public Interface IBPM00201Service
    Inherits R_IServicebase(Of BPM00200Back.BPM00201DTO)

End Interface
