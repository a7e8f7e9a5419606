' Declares a WCF streaming contract of four parameterless operations. Each returns a raw Message,
' declares R_ServiceExceptions as its fault, and is routed by an Action string equal to its method
' name.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_BackEnd
Imports R_Common
Imports GSM01000Back

<ServiceContract()>
Public Interface IGSM01020StreamingService

    ''' <summary>
    ''' Clients must send exactly this Action string, and the reply goes out under the same string
    ''' as its ReplyAction.
    ''' </summary>
    <OperationContract(Action:="getListAppUser", ReplyAction:="getListAppUser")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getListAppUser() As Message

    <OperationContract(Action:="getReplacementList", ReplyAction:="getReplacementList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getReplacementList() As Message

    <OperationContract(Action:="getListUser", ReplyAction:="getListUser")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getListUser() As Message

    <OperationContract(Action:="getDepartment", ReplyAction:="getDepartment")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDepartment() As Message

End Interface
