' Streams the icon list. User and language come from the streaming context into a BFM00200DTO, and
' BFM00200CLS returns a list of BFM00200CommonDTO. A non-null list is cut into CHUNK_SIZE byte
' chunks inside a Message named getIconList. A null list yields Nothing, and any exception becomes
' a service exception after the Try block.
Imports R_Common
Imports BFM00200Back
Imports BFM00200Common
Imports System.ServiceModel
Imports R_BackEnd

Public Class BFM00200StreamingService
    Implements IBFM00200StreamingService

    Public Function getIconList() As System.ServiceModel.Channels.Message Implements IBFM00200StreamingService.getIconList
        Dim loException As New R_Exception
        Dim loObj As New BFM00200Back.BFM00200CLS
        Dim loStreamChunk As List(Of Byte())
        Dim loRtn As System.ServiceModel.Channels.Message = Nothing
        Dim loRtnBFM00200 As List(Of BFM00200CommonDTO)
        Dim loParam As New BFM00200DTO

        Try
            loParam.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")
            loParam.CLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")
            loRtnBFM00200 = loObj.getIconList(loParam)

            ' An empty but non-null list is still chunked and sent, while Nothing leaves loRtn
            ' unset.
            If loRtnBFM00200 IsNot Nothing Then
                loStreamChunk = R_Utility.R_GetChunkData(Of BFM00200CommonDTO)(loRtnBFM00200, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage((From lrData In loStreamChunk Select lrData), "getIconList")
            End If

        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

End Class
