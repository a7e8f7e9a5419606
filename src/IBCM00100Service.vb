Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Declares no operations; all are inherited from R_IServicebase over BCM00100DTO.
''' </summary>
<ServiceContract()>
Public Interface IBCM00100Service
    Inherits R_IServicebase(Of BCM00100Back.BCM00100DTO)

End Interface
