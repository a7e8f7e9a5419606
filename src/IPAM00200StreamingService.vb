' Streaming WCF contract for PAM00200 with six parameterless operations: two lookups and four
' lists. Each returns a raw Message that the implementation builds, and each is routed by an
' action string equal to its method name.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IPAM00200StreamingService

    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="getCmbVehicleType", Action:="getCmbVehicleType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbVehicleType() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' The action names here mix lower- and upper-case starts, and each must be matched exactly,
    ''' because WCF compares action strings exactly, case included.
    ''' </summary>
    <OperationContract(ReplyAction:="getQuotaList", Action:="getQuotaList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getQuotaList() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="getQuotaVehicleTypeList", Action:="getQuotaVehicleTypeList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getQuotaVehicleTypeList() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="getQuotaUnitTypeList", Action:="getQuotaUnitTypeList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getQuotaUnitTypeList() As System.ServiceModel.Channels.Message


    ''' <summary>
    ''' A new operation added here needs an action string that is unique within this contract, or
    ''' the service host will reject the contract when it loads.
    ''' </summary>
    <OperationContract(ReplyAction:="getAvailableUnitTypeList", Action:="getAvailableUnitTypeList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getAvailableUnitTypeList() As System.ServiceModel.Channels.Message

End Interface
