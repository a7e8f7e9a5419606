' Streaming WCF contract for PAR00200 with two lookup operations and a report operation, all
' parameterless and returning raw Message objects chosen by their action strings.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IPAR00200StreamingService

    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="getCmbVehicleType", Action:="getCmbVehicleType")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getCmbVehicleType() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' The report call passes no typed parameters, so its input has to come through the message or
    ''' call context.
    ''' </summary>
    <OperationContract(ReplyAction:="getReport", Action:="getReport")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getReport() As System.ServiceModel.Channels.Message

End Interface
