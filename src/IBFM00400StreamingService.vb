' Streaming contract with three parameterless operations that return raw WCF messages. The first
' two share names and action strings with IBFM00100StreamingService, which is allowed across
' separate contracts.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd
Imports GSM02700Back
Imports GSM02700Common
Imports BFM00400Back
Imports BFM00400Common

<ServiceContract()>
Public Interface IBFM00400StreamingService

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    Function GetCmbProperty() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbPaymentGateway", ReplyAction:="GetCmbPaymentGateway")>
    Function GetCmbPaymentGateway() As Message

    ''' <summary>
    ''' getConfigList is the only lower-case action here, and clients must send that exact spelling
    ''' to be dispatched.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getConfigList", ReplyAction:="getConfigList")>
    Function getConfigList() As Message

End Interface
