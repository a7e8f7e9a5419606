Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' A bare R_IServicebase contract for OSR00200DTO, declaring no further operations.
''' </summary>
<ServiceContract()>
Public Interface IOSR00200Service
    Inherits R_IServicebase(Of OSR00200Back.OSR00200DTO)

End Interface
