Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

''' <summary>
''' Declares a WCF service contract of three parameterless operations, each returning a raw Message
''' and declaring R_ServiceExceptions as its fault; Action and ReplyAction strings equal the method
''' names.
''' </summary>
<ServiceContract()>
Public Interface IPAM00100StreamingService

    ''' <summary>
    ''' GetCmbProperty is upper-case but getParkingPriceList and getCmbVehicleType are
    ''' lower-case; clients must match each exactly.
    ''' </summary>
    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' The untyped Message leaves the body format to the implementation.
    ''' </summary>
    <OperationContract(ReplyAction:="getParkingPriceList", Action:="getParkingPriceList")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getParkingPriceList() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' Renaming this method leaves its Action string unchanged.
    ''' </summary>
    <OperationContract(ReplyAction:="getCmbVehicleType", Action:="getCmbVehicleType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbVehicleType() As System.ServiceModel.Channels.Message

End Interface
