Imports System.ServiceModel
Imports System.ServiceModel.Channels

Imports R_Common
Imports R_BackEnd
Imports SAM01300Common
Imports SAM01300Back


''' <summary>
''' Streams the SAM01300 locking list back as a WCF Message. The list from
''' SAM01300Cls.getLockingList is split into byte chunks of R_BackGlobalVar.CHUNK_SIZE and written
''' into a message named getLockingList.
''' </summary>
Public Class SAM01300StreamingService
    Implements ISAM01300StreamingService

    Public Function getLockingList() As Message Implements ISAM01300StreamingService.getLockingList
        Dim lcResult As R_Exception
        Dim loObj As SAM01300Cls
        Dim loRtn As List(Of SAM01300DTOnon)
        Dim llRtn As List(Of Byte())
        Dim loRtnMessage As Message

        lcResult = New R_Exception
        loObj = New SAM01300Cls
        llRtn = New List(Of Byte())
        Try
            loRtn = loObj.getLockingList

            ' Chunking produces a List(Of Byte()), so the message carries byte arrays rather than
            ' SAM01300DTOnon objects.
            llRtn = R_Utility.R_GetChunkData(loRtn, R_BackGlobalVar.CHUNK_SIZE)
            loRtnMessage = R_StreamUtility(Of Byte()).WriteToMessage(llRtn, "getLockingList")
        Catch ex As Exception
            lcResult.Add(ex)
        End Try
        lcResult.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtnMessage
    End Function
End Class
