' Streaming WCF contract for PMI00100 with seven parameterless operations: lookups, header and
' detail lists, and a report. Each returns a raw Message built by the implementation, and WCF
' selects each one by its action string.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IPMI00100StreamingService
    ''' <summary>
    ''' Action and ReplyAction are the same string for each operation, so a reply carries the name
    ''' of the call that produced it.
    ''' </summary>
    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetCmbPackagePosition", Action:="GetCmbPackagePosition")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbPackagePosition() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetCmbPackageCategory", Action:="GetCmbPackageCategory")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbPackageCategory() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetGridHeaderList", Action:="GetGridHeaderList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetGridHeaderList() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' Header and detail lists are separate calls with no parameters, so any link between them has
    ''' to travel in the message or context.
    ''' </summary>
    <OperationContract(ReplyAction:="GetGridDetailList", Action:="GetGridDetailList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetGridDetailList() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' This action starts in lower case, unlike most of the others here, and it has to be matched
    ''' exactly.
    ''' </summary>
    <OperationContract(ReplyAction:="getPackageInReport", Action:="getPackageInReport")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getPackageInReport() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' A new operation added to this contract needs its own unique action string, or the host will
    ''' reject the contract.
    ''' </summary>
    <OperationContract(ReplyAction:="GetCmbTower", Action:="GetCmbTower")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbTower() As System.ServiceModel.Channels.Message

End Interface
