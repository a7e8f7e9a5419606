' Streaming contract for BFM00300 with eleven parameterless operations. Every one returns a raw
' WCF message and declares R_ServiceExceptions as its fault. Each action string equals its method
' name, so dispatch depends on exact spelling and case.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd
Imports GSM02700Back
Imports GSM02700Common
Imports BFM00300Common
Imports BFM00300Back

<ServiceContract()>
Public Interface IBFM00300StreamingService

    ''' <summary>
    ''' getFacilityList and getCmbFacilityList differ only by Cmb and keep distinct actions, so each
    ''' reaches its own method.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getFacilityList", ReplyAction:="getFacilityList")>
    Function getFacilityList() As Message

    ''' <summary>
    ''' This and GetCmbProperty begin upper-case, while the other nine actions begin lower-case.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbPaymentMethod", ReplyAction:="GetCmbPaymentMethod")>
    Function GetCmbPaymentMethod() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="GetCmbProperty", ReplyAction:="GetCmbProperty")>
    Function GetCmbProperty() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getCmbFacilityList", ReplyAction:="getCmbFacilityList")>
    Function getCmbFacilityList() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getBookingFeeList", ReplyAction:="getBookingFeeList")>
    Function getBookingFeeList() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getVenueList", ReplyAction:="getVenueList")>
    Function getVenueList() As Message
    ''' <summary>
    ''' The names ending in 4 reuse action strings from IBFI00100StreamingService, and WCF only
    ''' requires actions to be unique within one contract.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getCmbFacilityList4", ReplyAction:="getCmbFacilityList4")>
    Function getCmbFacilityList4() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getCmbVenueList4", ReplyAction:="getCmbVenueList4")>
    Function getCmbVenueList4() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getViewList4", ReplyAction:="getViewList4")>
    Function getViewList4() As Message

    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getDailyList4", ReplyAction:="getDailyList4")>
    Function getDailyList4() As Message

    ''' <summary>
    ''' Shares its action with getIconList in IBFM00200StreamingService, which is allowed because
    ''' each contract dispatches separately.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(Action:="getIconList", ReplyAction:="getIconList")>
    Function getIconList() As Message

End Interface
