' Declares the WCF contracts for BFT00200. A typed service exchanges BFT00200DTO and also inherits
' the R_IServicebase operations for that DTO. A streaming service has parameterless operations
' that return a raw Channels.Message. Every operation lists R_ServiceExceptions as its fault type,
' so errors reach clients as typed faults.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd
Imports BFT00200Back

#Region "BFT00200"
<ServiceContract()>
Public Interface IBFT00200Service
    Inherits R_IServicebase(Of BFT00200DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doSubmitProcess(ByVal poParam As BFT00200DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub doRedraftProcess(ByVal poParam As BFT00200DTO)

    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getDefaultRefNo(ByVal poParam As BFT00200DTO) As String
End Interface

<ServiceContract()>
Public Interface IBFT00200StreamingService
    ''' <summary>
    ''' Dispatch matches this exact, case-sensitive Action string.
    ''' </summary>
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As Channels.Message

    <OperationContract(Action:="getCmbVenueList", ReplyAction:="getCmbVenueList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbVenueList() As Channels.Message

    <OperationContract(Action:="getCmbFacilityList", ReplyAction:="getCmbFacilityList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbFacilityList() As Channels.Message

    <OperationContract(Action:="GetCmbDeptCode", ReplyAction:="GetCmbDeptCode")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbDeptCode() As Channels.Message

    <OperationContract(Action:="getMaintainVenueList", ReplyAction:="getMaintainVenueList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getMaintainVenueList() As Channels.Message
End Interface
#End Region
