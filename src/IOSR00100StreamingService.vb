' Streaming WCF contract for OSR00100 with two lookup operations and one report operation, all
' returning raw Message objects and selected by their literal action strings.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IOSR00100StreamingService

    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetCmbVendor", Action:="GetCmbVendor")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbVendor() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' This action string starts with a lower-case letter while the others start with capitals, and
    ''' the client has to use exactly this case.
    ''' </summary>
    <OperationContract(ReplyAction:="getOrderingTransactionReport", Action:="getOrderingTransactionReport")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getOrderingTransactionReport() As System.ServiceModel.Channels.Message

End Interface
