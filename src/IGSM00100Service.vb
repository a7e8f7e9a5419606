' Defines two WCF contracts for GSM00100. A typed one over R_IServicebase(Of GSM00100DTO) adds a
' Boolean check and an email call. A streaming one returns a raw Message.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_BackEnd
Imports R_Common
Imports GSM00100Back

<ServiceContract()>
Public Interface IGSM00100Service
    Inherits R_IServicebase(Of GSM00100DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function CheckDelete(ByVal poParam As GSM00100DTO) As Boolean

    ''' <summary>
    ''' Takes an EmailDTO rather than the contract's own DTO and returns nothing; failures surface
    ''' as the declared fault.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub TestSendEmail(ByVal poParam As EmailDTO)

End Interface

<ServiceContract()>
Public Interface IGSM00100StreamingService

    <OperationContract(Action:="getSMTPList", ReplyAction:="getSMTPList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getSMTPList() As Message

End Interface
