' Lays out the WCF contracts for BPT00400. A typed contract inherits R_IServicebase(Of
' BPT00400DTO) and adds calls that take a String or the DTO. A streaming contract has five
' operations returning raw Message replies, among them getComboOvertimeList. Each operation
' declares R_ServiceExceptions as its fault.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_BackEnd
Imports R_Common
Imports BPT00400Back

<ServiceContract()>
Public Interface IBPT00400Service
    Inherits R_IServicebase(Of BPT00400DTO)

#Region "Standart Method"
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDefaultTermCondition(ByVal poParam As String) As BPT00400DTO

    ''' <summary>
    ''' The approve, reject, redraft and submit calls each take the whole DTO and return nothing, so
    ''' success is simply the absence of a fault.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doApproveProcess(ByVal poParam As BPT00400DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doRejectProcess(ByVal poParam As BPT00400DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doRedraftProcess(ByVal poParam As BPT00400DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doSubmitProcess(ByVal poParam As BPT00400DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getReferenceNo(ByVal poParam As BPT00400DTO) As BPT00400DTO

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getEnableApproveReject(ByVal poParam As String) As Boolean

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function checkEditFromTenantApps(ByVal poParam As BPT00400DTO) As Boolean
#End Region
End Interface

<ServiceContract()>
Public Interface IBPT00400StreamingService

    <OperationContract(Action:="getComboPropertyList", ReplyAction:="getComboPropertyList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getComboPropertyList() As Message

    <OperationContract(Action:="getComboUnitList", ReplyAction:="getComboUnitList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getComboUnitList() As Message

    ''' <summary>
    ''' Like its neighbours, this operation is routed by its Action string, so the literal must stay
    ''' in step with what clients send.
    ''' </summary>
    <OperationContract(Action:="getComboOvertimeList", ReplyAction:="getComboOvertimeList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getComboOvertimeList() As Message

    <OperationContract(Action:="getTransactionList", ReplyAction:="getTransactionList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getTransactionList() As Message

    <OperationContract(Action:="getTenantList", ReplyAction:="getTenantList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getTenantList() As Message

End Interface
