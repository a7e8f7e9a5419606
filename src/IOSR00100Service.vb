Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' No operations of its own, only R_IServicebase ones, typed by OSR00100DTO.
''' </summary>
<ServiceContract()>
Public Interface IOSR00100Service
    Inherits R_IServicebase(Of OSR00100Back.OSR00100DTO)

End Interface
