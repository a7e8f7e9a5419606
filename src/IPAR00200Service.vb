Imports System.ServiceModel
Imports R_BackEnd

''' <summary>
''' No operations of its own; the entity type is PAR00200DTO.
''' </summary>
<ServiceContract()>
Public Interface IPAR00200Service
    Inherits R_IServicebase(Of PAR00200Back.PAR00200DTO)

End Interface
