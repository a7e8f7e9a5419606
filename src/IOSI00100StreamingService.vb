' Streaming-style WCF contract with three parameterless operations that each return a raw Message
' chosen by an explicit action string instead of a typed result.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IOSI00100StreamingService

    ''' <summary>
    ''' Action and ReplyAction must stay unique within this contract, because WCF refuses to host a
    ''' contract in which two operations share an action.
    ''' </summary>
    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetVendorList", Action:="GetVendorList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetVendorList() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetProductList", Action:="GetProductList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetProductList() As System.ServiceModel.Channels.Message

End Interface
