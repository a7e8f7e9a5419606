' Record contract for BFT00100DTO. It adds getHintInfo4, which returns a DTO for a DTO, and
' doRapidCancel, which takes a DTO and returns nothing.
Imports R_Common
Imports R_BackEnd

Imports BFT00100Back
Imports System.ServiceModel
Imports GSM02700Back

<ServiceContract()>
Public Interface IBFT00100Service
    Inherits R_IServicebase(Of BFT00100DTO)

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract()>
    Function getHintInfo4(pcProperty As BFT00100DTO) As BFT00100DTO

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doRapidCancel(poParam As BFT00100DTO)
End Interface
