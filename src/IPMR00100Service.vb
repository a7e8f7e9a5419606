Imports System.ServiceModel
Imports R_BackEnd
Imports PMR00100Back

''' <summary>
''' Only R_IServicebase operations, over PMR00100DTO imported from PMR00100Back.
''' </summary>
<ServiceContract()>
Public Interface IPMR00100Service
    Inherits R_IServicebase(Of PMR00100DTO)

End Interface
