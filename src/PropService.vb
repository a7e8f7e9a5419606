' Declares the WCF contracts for the property modules, grouped by region. Typed services exchange
' a module DTO, and all but IBPF00900Service inherit R_IServicebase for that DTO. Streaming
' services take no arguments and return an untyped Channels.Message dispatched by an Action string
' equal to the method name. BPT00100 and BPT00200 each pair a typed service (reference numbers,
' terms, and approve, reject, redraft and submit steps) with a streaming service for lists. Every
' operation declares R_ServiceExceptions faults.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd
Imports BPI00100Back
Imports BPI00200Back
Imports ACM00100Back
Imports BPR00100Back
Imports BPT00200Back
Imports BPT00100Back
Imports BPF00900Back
Imports BPM00100Back
Imports BPM00200Back
Imports BPM00300Back
Imports BPM00500Back
#Region "BPI00100"
''' <summary>
''' GetCmbProperty here shares its Action with the next contract. That is legal only because each
''' contract keeps its own Action table.
''' </summary>
<ServiceContract()>
Public Interface IBPI00100StreamingService
    <OperationContract(Action:="GetCmbEFormType", ReplyAction:="GetCmbEFormType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbEFormType() As Channels.Message
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As Channels.Message

    ''' <summary>
    ''' GenerateInquiry returns its result as a raw message, so whatever the inquiry produces is not
    ''' typed by this contract.
    ''' </summary>
    <OperationContract(Action:="GenerateInquiry", ReplyAction:="GenerateInquiry")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GenerateInquiry() As Channels.Message
End Interface
#End Region
#Region "BPI00200"
<ServiceContract()>
Public Interface IBPI00200StreamingService
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As Channels.Message

    <OperationContract(Action:="GenerateInquiry", ReplyAction:="GenerateInquiry")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GenerateInquiry() As Channels.Message

    <OperationContract(Action:="GetCmbTransactionType", ReplyAction:="GetCmbTransactionType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbTransactionType() As Channels.Message
    ''' <summary>
    ''' Action strings here mix leading cases, as in GetCmbTransactionType and getTenantList, and
    ''' each must be sent exactly as written.
    ''' </summary>
    <OperationContract(Action:="getTenantList", ReplyAction:="getTenantList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getTenantList() As Channels.Message
End Interface
#End Region
#Region "BPR00100"
''' <summary>
''' Inherits R_IServicebase typed to BPR00100DTO and adds two lookups that return a BPR00100DTO.
''' </summary>
<ServiceContract()>
Public Interface IBPR00100Service
    Inherits R_IServicebase(Of BPR00100DTO)

    ''' <summary>
    ''' Takes a whole DTO and returns a new one. The reply is a deserialized copy, so callers must
    ''' use the returned object rather than expect poParam to be filled in.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getEmailIdAndFormat(ByVal poParam As BPR00100DTO) As BPR00100DTO

    ''' <summary>
    ''' Same result type as getEmailIdAndFormat, but keyed by a single string, so a caller needs
    ''' only that value rather than a populated DTO.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getEmailFormat(ByVal poParam As String) As BPR00100DTO
End Interface
''' <summary>
''' Report data comes through three separate Actions (getReport, getSubReport and getSubReport2), so
''' each part is fetched with its own request.
''' </summary>
<ServiceContract()>
Public Interface IBPR00100StreamingService
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As Channels.Message

    <OperationContract(Action:="GetCmbEFormType", ReplyAction:="GetCmbEFormType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbEFormType() As Channels.Message

    <OperationContract(Action:="GetCmbUnitType", ReplyAction:="GetCmbUnitType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbUnitType() As Channels.Message

    <OperationContract(Action:="getReport", ReplyAction:="getReport")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getReport() As Channels.Message

    <OperationContract(Action:="getSubReport", ReplyAction:="getSubReport")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getSubReport() As Channels.Message

    <OperationContract(Action:="getSubReport2", ReplyAction:="getSubReport2")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getSubReport2() As Channels.Message

    <OperationContract(Action:="geteFormLookupList", ReplyAction:="geteFormLookupList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function geteFormLookupList() As Channels.Message

    <OperationContract(Action:="getUnitLookupList", ReplyAction:="getUnitLookupList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getUnitLookupList() As Channels.Message

    <OperationContract(Action:="getTenantLookupList", ReplyAction:="getTenantLookupList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getTenantLookupList() As Channels.Message
End Interface
#End Region
#Region "BPT00100"
''' <summary>
''' Workflow contract for BPT00100. The four do Sub operations return nothing beyond completion or
''' an R_ServiceExceptions fault, while the functions return typed values the caller can act on.
''' </summary>
<ServiceContract()>
Public Interface IBPT00100Service
    Inherits R_IServicebase(Of BPT00100DTO)

    ''' <summary>
    ''' Keyed by a single string, unlike most operations here, which take the full DTO.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDefaultTermCondition(ByVal poParam As String) As BPT00100DTO

    ''' <summary>
    ''' Returns a fresh BPT00100DTO. A caller that wants the result must take it from the return
    ''' value, because changes to poParam stay on the server.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getReferenceNo(ByVal poParam As BPT00100DTO) As BPT00100DTO

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doApproveProcess(ByVal poParam As BPT00100DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doRejectProcess(ByVal poParam As BPT00100DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doRedraftProcess(ByVal poParam As BPT00100DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doSubmitProcess(ByVal poParam As BPT00100DTO)

    ''' <summary>
    ''' Returns a plain Boolean from a string argument, so the client gets a yes or no answer with
    ''' no accompanying detail.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getEnableApproveReject(ByVal poParam As String) As Boolean

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function checkEditFromTenantApps(ByVal poParam As BPT00100DTO) As Boolean
End Interface
''' <summary>
''' List side of BPT00100. Its Actions repeat those of IBPT00200StreamingService, which is allowed
''' because the two are separate contracts.
''' </summary>
<ServiceContract()>
Public Interface IBPT00100StreamingService
    <OperationContract(Action:="getComboPropertyList", ReplyAction:="getComboPropertyList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getComboPropertyList() As Channels.Message
    <OperationContract(Action:="getTransactionList", ReplyAction:="getTransactionList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getTransactionList() As Channels.Message
    <OperationContract(Action:="getTenantList", ReplyAction:="getTenantList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getTenantList() As Channels.Message
    <OperationContract(Action:="getComboUnitList", ReplyAction:="getComboUnitList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getComboUnitList() As Channels.Message
    <OperationContract(Action:="getWorkingList", ReplyAction:="getWorkingList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getWorkingList() As Channels.Message
End Interface
#End Region
#Region "BPT00200"
''' <summary>
''' Mirrors IBPT00100Service with BPT00200DTO in place of BPT00100DTO. The operations are declared
''' in a different order, which does not affect dispatch, since WCF routes by Action, not position.
''' </summary>
<ServiceContract()>
Public Interface IBPT00200Service
    Inherits R_IServicebase(Of BPT00200DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDefaultTermCondition(ByVal poParam As String) As BPT00200DTO

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doApproveProcess(ByVal poParam As BPT00200DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doRejectProcess(ByVal poParam As BPT00200DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doRedraftProcess(ByVal poParam As BPT00200DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doSubmitProcess(ByVal poParam As BPT00200DTO)
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getReferenceNo(ByVal poParam As BPT00200DTO) As BPT00200DTO
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getEnableApproveReject(ByVal poParam As String) As Boolean
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function checkEditFromTenantApps(ByVal poParam As BPT00200DTO) As Boolean
End Interface
''' <summary>
''' Uses the same five Actions as IBPT00100StreamingService, so a client must address the right
''' endpoint; the Action strings alone do not tell the two apart.
''' </summary>
<ServiceContract()>
Public Interface IBPT00200StreamingService

    <OperationContract(Action:="getComboPropertyList", ReplyAction:="getComboPropertyList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getComboPropertyList() As Channels.Message
    <OperationContract(Action:="getComboUnitList", ReplyAction:="getComboUnitList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getComboUnitList() As Channels.Message
    <OperationContract(Action:="getTransactionList", ReplyAction:="getTransactionList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getTransactionList() As Channels.Message
    <OperationContract(Action:="getTenantList", ReplyAction:="getTenantList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getTenantList() As Channels.Message
    <OperationContract(Action:="getWorkingList", ReplyAction:="getWorkingList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getWorkingList() As Channels.Message
End Interface
#End Region
#Region "BPF00900"
''' <summary>
''' Does not inherit R_IServicebase, so these three operations are the whole contract and it has no
''' DTO-typed base operations.
''' </summary>
<ServiceContract()>
Public Interface IBPF00900Service

    ''' <summary>
    ''' Returns an Integer, whereas userValidate returns nothing and so can signal only by
    ''' completing or faulting.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function captainValidate(ByVal poParam As BPF00900DTO) As Integer

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub userValidate(ByVal poParam As BPF00900DTO)
    ''' <summary>
    ''' Takes and returns BPF00900DTO. With no Action given, WCF derives the Action from the
    ''' contract and method names, so renaming either changes what clients must send.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function RSP_GF_GET_ACTIVE_DATE(ByVal poParam As BPF00900DTO) As BPF00900DTO

End Interface
#End Region

#Region "BPM00100"
''' <summary>
''' Streaming lists for BPM00100; the typed operations for the same module are in IBPM00100Service
''' below.
''' </summary>
<ServiceContract()>
Public Interface IBPM00100StreamingService
    <OperationContract(Action:="GET_PROPERTY_LIST", ReplyAction:="GET_PROPERTY_LIST")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GET_PROPERTY_LIST() As Channels.Message

    <OperationContract(Action:="GetList_BPM_PROPERTY_USER", ReplyAction:="GetList_BPM_PROPERTY_USER")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetList_BPM_PROPERTY_USER() As Channels.Message

    <OperationContract(Action:="GetCmbUser", ReplyAction:="GetCmbUser")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbUser() As Channels.Message
    <OperationContract(Action:="GetCmbLanguage", ReplyAction:="GetCmbLanguage")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbLanguage() As Channels.Message

    ''' <summary>
    ''' A check whose outcome comes back as an untyped message rather than a Boolean, so its layout
    ''' is agreed outside the contract.
    ''' </summary>
    <OperationContract(Action:="Check_RSP_ACTIVITY_VALIDITY", ReplyAction:="Check_RSP_ACTIVITY_VALIDITY")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function Check_RSP_ACTIVITY_VALIDITY() As Channels.Message
    <OperationContract(Action:="GetAllUserforLinQ", ReplyAction:="GetAllUserforLinQ")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetAllUserforLinQ() As Channels.Message
End Interface
<ServiceContract()>
Public Interface IBPM00100Service
    Inherits R_IServicebase(Of BPM00100DTO)

    ''' <summary>
    ''' Returns Object, so the concrete type of the reply must be one the serializer already knows,
    ''' or the reply cannot be sent. pcAction travels as a second argument alongside the DTO.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function ActiveInactive(ByVal poParam As BPM00100DTO, ByVal pcAction As String) As Object
End Interface
#End Region
#Region "BPM00100 USER ASSIGNMENT"
''' <summary>
''' Inherits R_IServicebase typed to BPM00101DTO, not BPM00100DTO, so its base operations carry a
''' different DTO from IBPM00100Service.
''' </summary>
<ServiceContract()>
Public Interface IBPM00100UAService
    Inherits R_IServicebase(Of BPM00101DTO)

    ''' <summary>
    ''' Request-reply with no return value; only completion or an R_ServiceExceptions fault comes
    ''' back.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub activityApprovalLog(ByVal poParam As BPM00101DTO)
End Interface
#End Region

#Region "BPM00200"
''' <summary>
''' getTenantDiscountList and getCmbVehicleType start lowercase, unlike their neighbours, and
''' clients must match that casing.
''' </summary>
<ServiceContract()>
Public Interface IBPM00200StreamingService
    <OperationContract(Action:="GetTenantList", ReplyAction:="GetTenantList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetTenantList() As Channels.Message
    <OperationContract(Action:="GetTenantPropertyList", ReplyAction:="GetTenantPropertyList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetTenantPropertyList() As Channels.Message
    <OperationContract(Action:="GetTenantDocList", ReplyAction:="GetTenantDocList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetTenantDocList() As Channels.Message
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As Channels.Message
    <OperationContract(Action:="getTenantDiscountList", ReplyAction:="getTenantDiscountList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getTenantDiscountList() As Channels.Message
    <OperationContract(Action:="getCmbVehicleType", ReplyAction:="getCmbVehicleType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbVehicleType() As Channels.Message
End Interface
#End Region

#Region "BPM00300"
''' <summary>
''' Only two list operations here; GetCmbProperty repeats an Action used by several other contracts
''' in this file.
''' </summary>
<ServiceContract()>
Public Interface IBPM00300StreamingService
    <OperationContract(Action:="GetTransactionList", ReplyAction:="GetTransactionList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetTransactionList() As Channels.Message
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As Channels.Message
End Interface
#End Region

#Region "BPM00500"
''' <summary>
''' Five list Actions for activity approval, all returning untyped messages and taking no arguments.
''' </summary>
<ServiceContract()>
Public Interface IBPM00500StreamingService
    <OperationContract(Action:="GetActivityApprovalList", ReplyAction:="GetActivityApprovalList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetActivityApprovalList() As Channels.Message
    <OperationContract(Action:="GetCmbApprovalList", ReplyAction:="GetCmbApprovalList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbApprovalList() As Channels.Message
    <OperationContract(Action:="GetCmbUserList", ReplyAction:="GetCmbUserList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbUserList() As Channels.Message
    <OperationContract(Action:="GetActivityApprovalUserList", ReplyAction:="GetActivityApprovalUserList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetActivityApprovalUserList() As Channels.Message
    <OperationContract(Action:="GetMultipleAssignmentList", ReplyAction:="GetMultipleAssignmentList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetMultipleAssignmentList() As Channels.Message
End Interface
#End Region

#Region "BPM00110"
''' <summary>
''' Typed contract for BPM00110, inheriting R_IServicebase for BPM00110DTO.
''' </summary>
<ServiceContract()>
Public Interface IBPM00110Service
    Inherits R_IServicebase(Of BPM00110DTO)
    ''' <summary>
    ''' Sends a BPM00110DTO and gets a new one back; the reply object, not poParam, holds whatever
    ''' the service returns.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getUserDetailById(ByVal poParam As BPM00110DTO) As BPM00110DTO
End Interface
#End Region
