Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd

Imports BFT00100Back

''' <summary>
''' Streaming contract for bookings. Every operation is parameterless, and its Action,
''' ReplyAction and WriteToMessage name are the same string.
''' </summary>
<ServiceContract()>
Public Interface IBFT00100StreamingService

    ''' <summary>
    ''' Action and ReplyAction are matched as exact strings, so the client must send getBookingList
    ''' with this casing.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getBookingList", ReplyAction:="getBookingList")>
    Function getBookingList() As Message

    ''' <summary>
    ''' This is the only capitalised action in this contract; every other action starts lowercase.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    Function GetCmbProperty() As Message

    ''' <summary>
    ''' Same action string as getCmbFacilityList4 in IBFI00100StreamingService.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getCmbFacilityList4", ReplyAction:="getCmbFacilityList4")>
    Function getCmbFacilityList4() As Message

    ''' <summary>
    ''' The attributes are listed in the other order here; .NET attribute order has no effect.
    ''' </summary>
    <OperationContract(Action:="getCmbVenueList4", ReplyAction:="getCmbVenueList4")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbVenueList4() As Message

    ''' <summary>
    ''' getViewList4 also appears, with the same action, in IBFI00100StreamingService.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getViewList4", ReplyAction:="getViewList4")>
    Function getViewList4() As Message

    ''' <summary>
    ''' The reply is a raw Message, so the contract itself names no type for the detail rows.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getBookFacilityDetailList", ReplyAction:="getBookFacilityDetailList")>
    Function getBookFacilityDetailList() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getTenantList", ReplyAction:="getTenantList")>
    Function getTenantList() As Message

    ''' <summary>
    ''' This is not the same action as getCmbPaymentType in IBCM00100StreamingService.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getPaymentTypeList", ReplyAction:="getPaymentTypeList")>
    Function getPaymentTypeList() As Message

    ''' <summary>
    ''' With no parameters, nothing in this signature can filter the times returned.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getCurrentTimeList", ReplyAction:="getCurrentTimeList")>
    Function getCurrentTimeList() As Message
End Interface
