' WCF contract whose two menu operations work on raw Message objects rather than typed parameters
' and results.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IMenuStreamingService

    ''' <summary>
    ''' WCF picks this operation by matching the incoming action header to "getMenu", so the client
    ''' must send that exact string.
    ''' </summary>
    <OperationContract(ReplyAction:="getMenu", Action:="getMenu")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getMenu() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="getMenuAccess", Action:="getMenuAccess")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getMenuAccess() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' This is the only operation here that names the menu DTO type, which puts that type into the
    ''' contract's published metadata.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub Dummy(poPar As List(Of TelerikMenuBackCls.MenuDTOnon))


End Interface
