Imports System.ServiceModel
Imports System.ServiceModel.Channels

Imports R_Common
Imports R_BackEnd
Imports SAM01500Common
Imports SAM01500Back

''' <summary>
''' Streams the locking list for one company. The company id is read from the streaming context,
''' passed to SAM01500Cls.getLockingList, and the result is split into byte chunks of
''' R_BackGlobalVar.CHUNK_SIZE and written into a WCF Message named getLockingList.
''' </summary>
Public Class SAM01500StreamingService
    Implements ISAM01500StreamingService

    Public Function getLockingList() As Message Implements ISAM01500StreamingService.getLockingList
        Dim lcResult As R_Exception
        Dim loObj As SAM01500Cls
        Dim loRtn As List(Of SAM01500DTOnon)
        Dim llRtn As List(Of Byte())
        Dim loRtnMessage As Message
        Dim lcCompId As String

        lcResult = New R_Exception
        loObj = New SAM01500Cls
        llRtn = New List(Of Byte())
        Try
            ' The caller must put the id in the streaming context under this exact key. This
            ' service reads cCompId, whereas the SAM01700 history service reads CompId.
            lcCompId = CType(R_Utility.R_GetStreamingContext("cCompId"), String)

            loRtn = loObj.getLockingList(lcCompId)

            llRtn = R_Utility.R_GetChunkData(loRtn, R_BackGlobalVar.CHUNK_SIZE)
            loRtnMessage = R_StreamUtility(Of Byte()).WriteToMessage(llRtn, "getLockingList")
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtnMessage
    End Function

End Class
