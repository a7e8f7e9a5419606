Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common

<ServiceContract()>
Public Interface ISAM01600StreamingService

    ''' <summary>
    ''' Parameterless and replies with a raw Message, like GetServerName.
    ''' </summary>
    <OperationContract(Action:="GetDatabaseName", ReplyAction:="GetDatabaseName")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetDatabaseName() As Message

    <OperationContract(Action:="GetServerName", ReplyAction:="GetServerName")>
    <FaultContract(GetType(R_ServiceExceptions))>
    Function GetServerName() As Message

    ''' <summary>
    ''' Its parameters bring DatabaseDTO and ServerDTO lists into the contract metadata, which the
    ''' Message-typed operations cannot name.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(R_ServiceExceptions))>
    Sub Dummy(poPar2 As List(Of SAM01600Back.DatabaseDTO), poPar3 As List(Of SAM01600Back.ServerDTO))

End Interface
