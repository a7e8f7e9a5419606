' Streaming WCF contract with five parameterless operations for OSM00100 lookups and lists, each
' returning a raw Message that the implementation builds and the client must decode itself.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IOSM00100StreamingService

    ''' <summary>
    ''' The names given for Action and ReplyAction are matched exactly against the message header;
    ''' changing the case or spelling on one side stops the call from routing.
    ''' </summary>
    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetVendorList", Action:="GetVendorList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetVendorList() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetVendorUserList", Action:="GetVendorUserList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetVendorUserList() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetCmbUserRoleList", Action:="GetCmbUserRoleList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbUserRoleList() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' Like the other operations, this one can fault only with R_ServiceExceptions as a declared
    ''' type, so clients can catch that fault type for errors from any of the five.
    ''' </summary>
    <OperationContract(ReplyAction:="GetCustomDayOffList", Action:="GetCustomDayOffList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCustomDayOffList() As System.ServiceModel.Channels.Message

End Interface
