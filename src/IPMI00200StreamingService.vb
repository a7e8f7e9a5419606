' Streaming WCF contract for PMI00200 with seven parameterless operations: lookups, header and
' detail lists, and a report. Each returns a raw Message and is routed by an action string equal
' to its method name.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IPMI00200StreamingService

    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetCmbPackagePosition", Action:="GetCmbPackagePosition")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbPackagePosition() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetCmbPackageCategory", Action:="GetCmbPackageCategory")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbPackageCategory() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' Header and detail lists come back as separate raw Messages, so the client has to decode each
    ''' one itself.
    ''' </summary>
    <OperationContract(ReplyAction:="GetGridHeaderList", Action:="GetGridHeaderList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetGridHeaderList() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetGridDetailList", Action:="GetGridDetailList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetGridDetailList() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' This report's action string starts with a capital, unlike the lower-case report action in
    ''' the PMI00100 contract; each client must use the string its own contract declares.
    ''' </summary>
    <OperationContract(ReplyAction:="GetPackageOutReport", Action:="GetPackageOutReport")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetPackageOutReport() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' A new operation added to this contract must not reuse any action string already used here,
    ''' or WCF will refuse to load the contract.
    ''' </summary>
    <OperationContract(ReplyAction:="GetCmbTower", Action:="GetCmbTower")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbTower() As System.ServiceModel.Channels.Message

End Interface
