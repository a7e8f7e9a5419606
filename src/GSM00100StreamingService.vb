Imports GSM00100Back
Imports R_Common
Imports R_BackEnd

''' <summary>
''' Streams the SMTP records of the company in the streaming context.
''' </summary>
Public Class GSM00100StreamingService
    Implements IGSM00100StreamingService

    ''' <summary>
    ''' Only CCOMPANY_ID is read from the streaming context; every other field of loPar keeps its
    ''' default when getSMTPList runs.
    ''' </summary>
    Public Function getSMTPList() As System.ServiceModel.Channels.Message Implements IGSM00100StreamingService.getSMTPList
        Dim loEx As New R_Exception
        Dim loCls As New GSM00100Cls
        Dim lcChunkData As List(Of Byte())
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        Dim loPar As New GSM00100DTO

        Try
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)

            Dim lcRtn As List(Of GSM00100DTO) = loCls.getSMTPList(loPar)

            ' A Nothing list skips chunking, so the caller gets a Nothing Message rather than an
            ' empty stream.
            If lcRtn IsNot Nothing Then
                lcChunkData = R_Utility.R_GetChunkData(Of GSM00100DTO)(lcRtn, R_BackGlobalVar.CHUNK_SIZE)
                ' The stream name equals the operation name; keep the two in step if the operation
                ' is renamed.
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "getSMTPList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

End Class
