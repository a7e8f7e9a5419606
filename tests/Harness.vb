Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.Serialization
Imports System.ServiceModel.Channels

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the host once, with the start's own code, on a free loopback port and a fresh temporary database,
''' and calls its services through WCF.
''' </summary>
Public Module Harness

    Private ReadOnly moLock As New Object
    Private mcBaseAddress As String
    Private mcMailMergeFolder As String

    Private Function BaseAddress() As String
        SyncLock moLock
            If mcBaseAddress Is Nothing Then
                Dim loListener As New TcpListener(IPAddress.Loopback, 0)
                loListener.Start()
                Dim lnPort = DirectCast(loListener.LocalEndpoint, IPEndPoint).Port
                loListener.Stop()
                Dim lcDir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
                mcMailMergeFolder = Path.Combine(lcDir, "MailMerge")
                Directory.CreateDirectory(mcMailMergeFolder)
                Dim lcBase = $"http://127.0.0.1:{lnPort}/IXVEVIK/"
                Program.Start(New NameValueCollection From {{"BaseAddress", lcBase}, {"DatabaseFile", Path.Combine(lcDir, "test.db")},
                                                            {"MailMergeFolder", mcMailMergeFolder}})
                mcBaseAddress = lcBase
            End If
            Return mcBaseAddress
        End SyncLock
    End Function

    Public Function MailMergeFolder() As String
        BaseAddress()
        Return mcMailMergeFolder
    End Function

    ''' <summary>Runs SQL on the host's database; @NAME values come from the properties of poParam.</summary>
    Public Sub Sql(pcSql As String, Optional poParam As Object = Nothing)
        BaseAddress()
        DbHelper.Execute(pcSql, poParam)
    End Sub

    ''' <summary>A client of the contract T of the service class pcClass, for plain calls.</summary>
    Public Function Client(Of T)(pcClass As String) As T
        Dim loBinding As New BasicHttpBinding With {.MaxReceivedMessageSize = Integer.MaxValue}
        Return New ChannelFactory(Of T)(loBinding, BaseAddress() & pcClass & ".svc").CreateChannel()
    End Function

    ''' <summary>The messages of the R_ServiceExceptions fault that poCall raises.</summary>
    Public Function Fault(poCall As Action) As String
        Return String.Join(" ", Assert.Throws(Of FaultException(Of R_ServiceExceptions))(poCall).Detail.Messages)
    End Function

    ''' <summary>
    ''' A streaming call: sends paContext (name, value, name, value...) as R_StreamingContext headers and decodes the
    ''' chunked reply into rows.
    ''' </summary>
    Public Function Stream(Of TContract, TRow)(pcClass As String, poCall As Func(Of TContract, Message), ParamArray paContext() As String) As List(Of TRow)
        Dim laBytes = Reply(pcClass, poCall, paContext).GetBody(Of List(Of Byte()))().SelectMany(Function(c) c).ToArray()
        Return DirectCast(New DataContractSerializer(GetType(List(Of TRow))).ReadObject(New MemoryStream(laBytes)), List(Of TRow))
    End Function

    ''' <summary>A streaming call whose reply holds the rows themselves, unchunked.</summary>
    Public Function Rows(Of TContract, TRow)(pcClass As String, poCall As Func(Of TContract, Message), ParamArray paContext() As String) As List(Of TRow)
        Return Reply(pcClass, poCall, paContext).GetBody(Of List(Of TRow))()
    End Function

    Private Function Reply(Of TContract)(pcClass As String, poCall As Func(Of TContract, Message), paContext() As String) As Message
        Dim loChannel = Client(Of TContract)(pcClass)
        Using New OperationContextScope(DirectCast(loChannel, IContextChannel))
            For lnIndex = 0 To paContext.Length - 1 Step 2
                OperationContext.Current.OutgoingMessageHeaders.Add(
                    MessageHeader.CreateHeader(paContext(lnIndex), R_Utility.STREAMING_CONTEXT_NAMESPACE, paContext(lnIndex + 1)))
            Next
            Return poCall(loChannel)
        End Using
    End Function

    ''' <summary>Record maintenance through a record contract: adds poRecord, changes it with poEdit, saves it in edit mode and reads it back.</summary>
    Public Function AddEditRead(Of T)(poClient As R_BackEnd.R_IServicebase(Of T), poRecord As T, poEdit As Action(Of T)) As T
        poClient.Svc_R_Save(poRecord, eCRUDMode.AddMode)
        poEdit(poRecord)
        poClient.Svc_R_Save(poRecord, eCRUDMode.EditMode)
        Return poClient.Svc_R_GetRecord(poRecord)
    End Function

End Module
