Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common

<ServiceContract()>
Public Interface ISAM01700StreamingService

    ''' <summary>
    ''' Parameterless; replies with a raw Message.
    ''' </summary>
    <OperationContract(Action:="GetHistory", ReplyAction:="GetHistory")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetHistory() As Message

    ''' <summary>
    ''' Only brings SAM01700DTO lists into the contract metadata, because the Message reply of
    ''' GetHistory names no type.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub Dummy(poPar As List(Of SAM01700Back.SAM01700DTO))

End Interface
