Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Adds nothing beyond R_IServicebase; every operation is typed by BCM00200DTO.
''' </summary>
<ServiceContract()>
Public Interface IBCM00200Service
    Inherits R_IServicebase(Of BCM00200Back.BCM00200DTO)

End Interface
