Imports System.ServiceModel
Imports R_BackEnd
Imports BFM00300Back

''' <summary>
''' Only inherited R_IServicebase operations, typed by BFM00302DTO from BFM00300Back.
''' </summary>
<ServiceContract()>
Public Interface IBFM00302Service
    Inherits R_IServicebase(Of BFM00302DTO)

End Interface
