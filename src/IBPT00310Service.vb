' Specifies the WCF contracts behind BPT00310. A typed contract is built on R_IServicebase(Of
' BPT00310DTO) with extra calls that take a String or the DTO. A streaming contract holds
' parameterless operations answered with a raw Message. All operations declare R_ServiceExceptions
' as their fault contract.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_BackEnd
Imports R_Common
Imports BPT00310Back

''' <summary>
''' Because it inherits R_IServicebase, any implementation must also provide that interface's
''' members, with BPT00310DTO as the type argument.
''' </summary>
<ServiceContract()>
Public Interface IBPT00310Service
    Inherits R_IServicebase(Of BPT00310DTO)

#Region "Standart Method"
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDefaultTermCondition(ByVal poParam As String) As BPT00310DTO

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doApproveProcess(ByVal poParam As BPT00310DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doRejectProcess(ByVal poParam As BPT00310DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doRedraftProcess(ByVal poParam As BPT00310DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doSubmitProcess(ByVal poParam As BPT00310DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getReferenceNo(ByVal poParam As BPT00310DTO) As BPT00310DTO

    ''' <summary>
    ''' Takes a String, not the DTO, and reduces the answer to a single Boolean.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getEnableApproveReject(ByVal poParam As String) As Boolean

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function checkEditFromTenantApps(ByVal poParam As BPT00310DTO) As Boolean
#End Region
End Interface

<ServiceContract()>
Public Interface IBPT00310StreamingService

    ''' <summary>
    ''' The reply is a Message, so no data contract shapes it; the client must read the body in
    ''' whatever form the implementation writes.
    ''' </summary>
    <OperationContract(Action:="getComboPropertyList", ReplyAction:="getComboPropertyList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getComboPropertyList() As Message

    <OperationContract(Action:="getComboUnitList", ReplyAction:="getComboUnitList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getComboUnitList() As Message

    <OperationContract(Action:="getTransactionList", ReplyAction:="getTransactionList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getTransactionList() As Message

    <OperationContract(Action:="getTenantList", ReplyAction:="getTenantList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getTenantList() As Message

    <OperationContract(Action:="getWorkingList", ReplyAction:="getWorkingList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getWorkingList() As Message
End Interface
