' Record contract for BFI00100DTO built on R_IServicebase. It adds getHintInfo4, which takes and
' returns a whole BFI00100DTO.
Imports R_Common
Imports R_BackEnd

Imports BFI00100Back
Imports GSM02700Back
Imports System.ServiceModel

<ServiceContract()>
Public Interface IBFI00100Service
    Inherits R_IServicebase(Of BFI00100DTO)

    <OperationContract>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getHintInfo4(pcProperty As BFI00100DTO) As BFI00100DTO
End Interface
