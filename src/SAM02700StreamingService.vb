' GetData loads a List(Of SAM02700DTOnon) from SAM02700Cls. R_Utility.R_GetChunkData cuts that
' list into byte arrays sized by R_BackGlobalVar.CHUNK_SIZE, and R_StreamUtility writes them into
' a WCF message tagged GetData.
Imports System.ServiceModel
Imports System.ServiceModel.Channels

Imports R_Common
Imports R_BackEnd
Imports SAM02700Common
Imports SAM02700Back


Public Class SAM02700StreamingService
    Implements ISAM02700StreamingService

    Public Function GetData() As Channels.Message Implements ISAM02700StreamingService.GetData
        Dim loEx As New R_Exception
        Dim loCls As New SAM02700Cls()
        Dim loResult As List(Of SAM02700DTOnon)
        Dim chunks As New List(Of Byte())
        Dim loRtnMessage As Message = Nothing

        Try
            loResult = loCls.GetData()

            chunks = R_Utility.R_GetChunkData(loResult, R_BackGlobalVar.CHUNK_SIZE)

            loRtnMessage = R_StreamUtility(Of Byte()).WriteToMessage(chunks.AsEnumerable(), "GetData")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' All three steps share one Try block, so a failure in any of them is collected in loEx
        ' and checked before the message is returned.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loRtnMessage

    End Function

End Class
