Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' The contract is R_IServicebase over PAR00100DTO alone, with no additions.
''' </summary>
<ServiceContract()>
Public Interface IPAR00100Service
    Inherits R_IServicebase(Of PAR00100Back.PAR00100DTO)

End Interface
