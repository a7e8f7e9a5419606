' Declares a WCF streaming contract of three parameterless operations that return raw Message
' replies, each faulting with R_ServiceExceptions.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_BackEnd
Imports R_Common

<ServiceContract()>
Public Interface IGSM01100StreamingService

    ''' <summary>
    ''' These Action strings start with a capital letter, and action matching uses the exact string,
    ''' so clients must send this casing.
    ''' </summary>
    <OperationContract(Action:="GetCmbModule", ReplyAction:="GetCmbModule")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbModule() As Message

    <OperationContract(Action:="GetTransactionList", ReplyAction:="GetTransactionList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetTransactionList() As Message

    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As Message

End Interface
