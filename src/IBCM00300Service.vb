Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Pure R_IServicebase contract over BCM00300DTO, with no extra operations declared.
''' </summary>
<ServiceContract()>
Public Interface IBCM00300Service
    Inherits R_IServicebase(Of BCM00300Back.BCM00300DTO)

End Interface
