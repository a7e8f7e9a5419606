Imports System.ServiceModel
Imports R_BackEnd
Imports BFR00300Back

''' <summary>
''' Every operation comes from R_IServicebase, with BFR00300DTO as entity type.
''' </summary>
<ServiceContract()>
Public Interface IBFR00300Service
    Inherits R_IServicebase(Of BFR00300DTO)

End Interface
