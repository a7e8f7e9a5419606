' Streaming WCF contract for PAR00300 with a report operation and four lookup operations. Each
' returns a raw Message and is routed by an action string equal to its method name, so the client
' and this contract must agree on those strings exactly.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IPAR00300StreamingService

    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="getReport", Action:="getReport")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getReport() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' The lookups for building, unit and tenant are separate operations with no parameters, so any
    ''' filtering the implementation applies must come from outside this signature.
    ''' </summary>
    <OperationContract(ReplyAction:="getCmbBuilding", Action:="getCmbBuilding")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbBuilding() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="getCmbUnit", Action:="getCmbUnit")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbUnit() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="getCmbTenant", Action:="getCmbTenant")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbTenant() As System.ServiceModel.Channels.Message

End Interface
