Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' Adds nothing to R_IServicebase; every operation uses PAR00300DTO.
''' </summary>
<ServiceContract()>
Public Interface IPAR00300Service
    Inherits R_IServicebase(Of PAR00300Back.PAR00300DTO)

End Interface
