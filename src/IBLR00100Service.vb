Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Declares nothing itself; R_IServicebase over BLR00100DTO provides every operation.
''' </summary>
<ServiceContract()>
Public Interface IBLR00100Service
    Inherits R_IServicebase(Of BLR00100Back.BLR00100DTO)

End Interface
