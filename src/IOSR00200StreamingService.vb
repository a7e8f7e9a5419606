' Streaming WCF contract for OSR00200 that pairs a report operation with two lookup operations,
' each returning a raw Message and routed by its own action string.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IOSR00200StreamingService

    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' The same action string can appear in other contracts without conflict, because WCF routes
    ''' actions within each contract's own endpoint.
    ''' </summary>
    <OperationContract(ReplyAction:="getRevenueSharingReport", Action:="getRevenueSharingReport")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getRevenueSharingReport() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetCmbVendor", Action:="GetCmbVendor")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbVendor() As System.ServiceModel.Channels.Message

End Interface
