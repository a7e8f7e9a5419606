' Streaming WCF contract for PAT00100 with four lookup operations and two list operations. Each is
' parameterless, returns a raw Message built by the implementation, and is selected by an action
' string that must match the client's exactly.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IPAT00100StreamingService

    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="getCmbUnit", Action:="getCmbUnit")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbUnit() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="getCmbTenant", Action:="getCmbTenant")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbTenant() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="getCmbVehicleType", Action:="getCmbVehicleType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbVehicleType() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' The attributes are listed in the reverse order here, which does not change the contract.
    ''' </summary>
    <FaultContract(GetType(R_ServiceExceptions))>
    <OperationContract(ReplyAction:="getParkingList", Action:="getParkingList")>
    Function getParkingList() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' A new operation added to this contract must use an action string not already used here, or
    ''' WCF will fail when it loads the contract.
    ''' </summary>
    <OperationContract(ReplyAction:="getParkingPeriodList", Action:="getParkingPeriodList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getParkingPeriodList() As System.ServiceModel.Channels.Message
End Interface
