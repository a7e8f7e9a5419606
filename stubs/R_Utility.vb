' Stand-in for the outside framework: streaming-context headers in, chunked rows out.
Namespace R_Common

    Public Class R_Utility

        Public Const STREAMING_CONTEXT_NAMESPACE As String = "R_StreamingContext"

        ''' <summary>The value of the incoming SOAP header named pcKey in namespace R_StreamingContext; Nothing when none was sent.</summary>
        Public Shared Function R_GetStreamingContext(pcKey As String) As Object
            Dim loHeaders = OperationContext.Current.IncomingMessageHeaders
            Dim lnIndex = loHeaders.FindHeader(pcKey, STREAMING_CONTEXT_NAMESPACE)
            If lnIndex < 0 Then Return Nothing
            Return loHeaders.GetHeader(Of String)(lnIndex)
        End Function

        Public Shared Function R_GetStreamingContext(Of T)(pcKey As String) As T
            Dim loValue = R_GetStreamingContext(pcKey)
            If loValue Is Nothing Then Return Nothing
            Return CType(Convert.ChangeType(loValue, GetType(T)), T)
        End Function

        ''' <summary>The items serialized together as a List(Of T), cut into byte arrays of at most pnChunkSize bytes.</summary>
        Public Shared Function R_GetChunkData(Of T)(poItems As IEnumerable(Of T), pnChunkSize As Integer) As List(Of Byte())
            Dim loChunks As New List(Of Byte())
            Dim laBytes As Byte()
            Using loStream As New MemoryStream()
                Dim loSerializer As New DataContractSerializer(GetType(List(Of T)))
                loSerializer.WriteObject(loStream, New List(Of T)(poItems))
                laBytes = loStream.ToArray()
            End Using
            For lnStart = 0 To laBytes.Length - 1 Step pnChunkSize
                Dim laChunk(Math.Min(pnChunkSize, laBytes.Length - lnStart) - 1) As Byte
                Array.Copy(laBytes, lnStart, laChunk, 0, laChunk.Length)
                loChunks.Add(laChunk)
            Next
            Return loChunks
        End Function

    End Class

    Public Class R_StreamUtility(Of T)

        ''' <summary>A reply with the given action whose body is the items as a List(Of T).</summary>
        Public Shared Function WriteToMessage(poItems As IEnumerable(Of T), pcAction As String) As Message
            Dim loVersion = MessageVersion.Soap11
            If OperationContext.Current IsNot Nothing Then loVersion = OperationContext.Current.IncomingMessageVersion
            Return Message.CreateMessage(loVersion, pcAction, New List(Of T)(poItems))
        End Function

    End Class

End Namespace
