Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Same shape as IBPM00201Service, but typed by BPM00202DTO instead.
''' </summary>
<ServiceContract()>
Public Interface IBPM00202Service
    Inherits R_IServicebase(Of BPM00200Back.BPM00202DTO)

End Interface
