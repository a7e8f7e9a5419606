' Streaming WCF contract with three operations that return raw Message objects; clients reach each
' one by sending its literal action name.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IOSI00200StreamingService

    ''' <summary>
    ''' Each operation takes no parameters, so any input the implementation needs has to arrive
    ''' through the message or its context, not through this signature.
    ''' </summary>
    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetCmbVendor", Action:="GetCmbVendor")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbVendor() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetGridList", Action:="GetGridList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetGridList() As System.ServiceModel.Channels.Message

End Interface
