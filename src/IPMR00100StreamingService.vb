' Streaming WCF contract for PMR00100 with two lookups and a summary report operation, each
' returning a raw Message chosen by an exact action string.
Imports System.ServiceModel
Imports R_Common
Imports R_BackEnd

<ServiceContract()>
Public Interface IPMR00100StreamingService

    <OperationContract(ReplyAction:="GetCmbProperty", Action:="GetCmbProperty")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbProperty() As System.ServiceModel.Channels.Message

    <OperationContract(ReplyAction:="GetCmbTower", Action:="GetCmbTower")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetCmbTower() As System.ServiceModel.Channels.Message

    ''' <summary>
    ''' The report operation takes no typed parameters, so its input has to travel in the message or
    ''' the call context, and its result must be decoded by the client.
    ''' </summary>
    <OperationContract(ReplyAction:="getPackageSummaryReport", Action:="getPackageSummaryReport")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function getPackageSummaryReport() As System.ServiceModel.Channels.Message

End Interface
