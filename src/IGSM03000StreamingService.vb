' Declares a WCF streaming contract of three parameterless operations, each returning a raw
' Message and declaring R_ServiceExceptions as its fault.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_BackEnd
Imports R_Common

<ServiceContract()>
Public Interface IGSM03000StreamingService

    <OperationContract(Action:="getUserList", ReplyAction:="getUserList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getUserList() As Message

    <OperationContract(Action:="getUserMenuApprovalList", ReplyAction:="getUserMenuApprovalList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getUserMenuApprovalList() As Message

    ''' <summary>
    ''' Unlike the two above, this Action is capitalised; since dispatch compares the exact string,
    ''' its casing is part of the contract.
    ''' </summary>
    <OperationContract(Action:="GetCmbMenuList", ReplyAction:="GetCmbMenuList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbMenuList() As Message


End Interface
