' Streaming WCF contract for PAR00100 with one lookup and one report operation, both returning raw
' Message objects routed by explicit action names.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IPAR00100StreamingService

    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="getReport", Action:="getReport")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getReport() As System.ServiceModel.Channels.Message

End Interface
