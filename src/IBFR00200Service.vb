Imports System.ServiceModel
Imports R_BackEnd
Imports BFR00200Back

''' <summary>
''' No operations of its own; R_IServicebase supplies all of them, over BFR00200DTO.
''' </summary>
<ServiceContract()>
Public Interface IBFR00200Service
    Inherits R_IServicebase(Of BFR00200DTO)

End Interface
