' Streams SAM02600 data. GetData loads a list of SAM02600DTOnon from SAM02600Cls, splits it into
' byte chunks sized by R_BackGlobalVar.CHUNK_SIZE, and wraps those chunks in a WCF message under
' the action GetData.
Imports System.ServiceModel
Imports System.ServiceModel.Channels

Imports R_Common
Imports R_BackEnd
Imports SAM02600Common
Imports SAM02600Back


Public Class SAM02600StreamingService
    Implements ISAM02600StreamingService

    Public Function GetData() As Channels.Message Implements ISAM02600StreamingService.GetData
        Dim loEx As New R_Exception
        Dim loCls As New SAM02600Cls()
        Dim loResult As List(Of SAM02600DTOnon)
        Dim chunks As New List(Of Byte())
        Dim loRtnMessage As Message = Nothing

        Try
            loResult = loCls.GetData()

            chunks = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)

            loRtnMessage = R_StreamUtility(Of Byte()).WriteToMessage(chunks.AsEnumerable(), "GetData")
        Catch ex As Exception
            loEx.Add(ex)
        End Try


        ' Errors from loading, chunking or writing are all caught into loEx and checked here
        ' before loRtnMessage is returned.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtnMessage

    End Function

End Class
