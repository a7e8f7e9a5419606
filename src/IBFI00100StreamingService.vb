' Streaming contract with five parameterless BFI00100 operations, each returning a raw WCF message
' tagged with an explicit action string.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd

Imports BFI00100Back

<ServiceContract()>
Public Interface IBFI00100StreamingService

    ''' <summary>
    ''' This action begins upper-case while the other four begin lower-case, and WCF dispatch
    ''' compares action strings exactly.
    ''' </summary>
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As Channels.Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getCmbFacilityList4", ReplyAction:="getCmbFacilityList4")>
    Function getCmbFacilityList4() As Message

    <OperationContract(Action:="getCmbVenueList4", ReplyAction:="getCmbVenueList4")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbVenueList4() As Message

    <OperationContract(Action:="getViewList4", ReplyAction:="getViewList4")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getViewList4() As Message

    ''' <summary>
    ''' The attribute order differs from getCmbFacilityList4 above, which has no effect because
    ''' attributes are unordered.
    ''' </summary>
    <OperationContract(Action:="getBookingInquiryList", ReplyAction:="getBookingInquiryList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getBookingInquiryList() As Message



End Interface
