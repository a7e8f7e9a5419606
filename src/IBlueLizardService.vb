' Declares WCF contracts for three modules: a lookup streaming service, a BLR00100 streaming
' service, and BLT00100 streaming and typed services. Apart from Dummy, streaming operations take
' no arguments and return an untyped Channels.Message chosen by its Action string, so the contract
' does not describe their bodies. The typed BLT00100 service exchanges BLT00100DTO and inherits
' the R_IServicebase operations for that DTO. All operations declare R_ServiceExceptions faults.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd
Imports BIMASAKTI_LookUpBack
Imports BLR00100Back
Imports BLT00100Back

#Region "BIMASAKTI LookUp"
<ServiceContract()>
Public Interface IBIMASAKTI_LookUpStreamingService

    ''' <summary>
    ''' Each Action here equals its method name. WCF requires Actions to be unique within one
    ''' contract, so a new operation must pick an unused string or WCF rejects the contract.
    ''' </summary>
    <OperationContract(Action:="RFT_GET_GSB_GEOGRAPHY_INFO", ReplyAction:="RFT_GET_GSB_GEOGRAPHY_INFO")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function RFT_GET_GSB_GEOGRAPHY_INFO() As Channels.Message

    <OperationContract(Action:="getLookUpUnit", ReplyAction:="getLookUpUnit")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getLookUpUnit() As Channels.Message

    <OperationContract(Action:="getLookUpAllUnit", ReplyAction:="getLookUpAllUnit")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getLookUpAllUnit() As Channels.Message

    <OperationContract(Action:="getLookUpFacility", ReplyAction:="getLookUpFacility")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getLookUpFacility() As Channels.Message

    <OperationContract(Action:="getLookUpVenue", ReplyAction:="getLookUpVenue")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getLookUpVenue() As Channels.Message

    ''' <summary>
    ''' Unlike the other operations, this one takes typed lists of ParameterDTO, cmbBoxDTO and the
    ''' four LookUp DTO types. That puts those types into this contract's metadata, which the
    ''' Message-returning operations cannot do. It has no explicit Action, so it gets one derived
    ''' from the contract and method names.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub Dummy(ByVal poPar As List(Of ParameterDTO), ByVal poPar1 As List(Of cmbBoxDTO), ByVal poPar2 As List(Of LookUpUnitDTO),
              ByVal poPar3 As List(Of LookUpFacilityDTO), ByVal poPar4 As List(Of LookUpVenueDTO),
              ByVal poPar5 As List(Of LookUpAllUnitDTO))

End Interface
#End Region
#Region "BLR00100"
''' <summary>
''' This contract reuses Action names such as GetCmbProperty and getCmbNationality from other
''' contracts. That is allowed because Action uniqueness applies per contract, and each endpoint
''' exposes a single contract.
''' </summary>
<ServiceContract()>
Public Interface IBLR00100StreamingService
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As Channels.Message

    <OperationContract(Action:="getCmbBuilding", ReplyAction:="getCmbBuilding")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbBuilding() As Channels.Message

    <OperationContract(Action:="getCmbNationality", ReplyAction:="getCmbNationality")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbNationality() As Channels.Message

    <OperationContract(Action:="getCmbGender", ReplyAction:="getCmbGender")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbGender() As Channels.Message
    <OperationContract(Action:="getReport", ReplyAction:="getReport")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getReport() As Channels.Message
End Interface
#End Region

#Region "BLT00100"
<ServiceContract()>
Public Interface IBLT00100StreamingService
    ''' <summary>
    ''' The grid operations return lists as untyped messages, so the row layout is an agreement
    ''' between client and server rather than part of the contract.
    ''' </summary>
    <OperationContract(Action:="getGridLivingPermitMemberList", ReplyAction:="getGridLivingPermitMemberList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getGridLivingPermitMemberList() As Channels.Message

    <OperationContract(Action:="getGridLivingPermitList", ReplyAction:="getGridLivingPermitList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getGridLivingPermitList() As Channels.Message

    <OperationContract(Action:="getCmbGender", ReplyAction:="getCmbGender")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbGender() As Channels.Message

    <OperationContract(Action:="getCmbIDType", ReplyAction:="getCmbIDType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbIDType() As Channels.Message

    <OperationContract(Action:="getCmbNationality", ReplyAction:="getCmbNationality")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbNationality() As Channels.Message

    <OperationContract(Action:="getCmbRelation", ReplyAction:="getCmbRelation")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbRelation() As Channels.Message

    <OperationContract(Action:="getCmbTransStatus", ReplyAction:="getCmbTransStatus")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbTransStatus() As Channels.Message

    <OperationContract(Action:="getCmbTransType", ReplyAction:="getCmbTransType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbTransType() As Channels.Message

    <OperationContract(Action:="getCmbTenant", ReplyAction:="getCmbTenant")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbTenant() As Channels.Message

    <OperationContract(Action:="getCmbUnit", ReplyAction:="getCmbUnit")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbUnit() As Channels.Message

    <OperationContract(Action:="getCmbFloor", ReplyAction:="getCmbFloor")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbFloor() As Channels.Message

    <OperationContract(Action:="getCmbBuilding", ReplyAction:="getCmbBuilding")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbBuilding() As Channels.Message

    ''' <summary>
    ''' This Action is getCmbProperty with a lowercase g, while other contracts use GetCmbProperty.
    ''' Action matching is case-sensitive, so a client must send exactly this casing.
    ''' </summary>
    <OperationContract(Action:="getCmbProperty", ReplyAction:="getCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbProperty() As Channels.Message

    <OperationContract(Action:="getLookupUnit", ReplyAction:="getLookupUnit")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getLookupUnit() As Channels.Message
End Interface

''' <summary>
''' Typed counterpart of the streaming contract above. Its own operations and the inherited
''' R_IServicebase ones carry BLT00100DTO.
''' </summary>
<ServiceContract()>
Public Interface IBLT00100Service
    Inherits R_IServicebase(Of BLT00100DTO)

    ''' <summary>
    ''' Request-reply despite returning nothing: the caller gets either an empty reply or an
    ''' R_ServiceExceptions fault. poParam is serialized, so changes made by the service never reach
    ''' the caller's object.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doMoveOutPermit(ByVal poParam As BLT00100DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doConfirmProcess(ByVal poParam As BLT00100DTO)
End Interface
#End Region
