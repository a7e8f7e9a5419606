Imports GSM01000Back
Imports R_Common
Imports R_BackEnd

''' <summary>
''' Streams the document numbering of the company in the streaming context.
''' </summary>
Public Class GSM01010StreamingService
    Implements IGSM01010StreamingService

    Public Function getDataGridTransNum() As System.ServiceModel.Channels.Message Implements IGSM01010StreamingService.getDataGridTransNum
        Dim loEx As New R_Exception
        Dim loCls As New GSM01010Cls
        Dim lcChunkData As List(Of Byte())
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        Dim loPar As New GSM01010DocNumGridDTO

        Try
            ' The company id is the only input and must be set by the caller under this exact
            ' context key.
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)

            Dim lcRtn As List(Of GSM01010DocNumGridDTO) = loCls.getDataGridTransNum(loPar)

            ' When the list is Nothing no message is built, and loResult stays Nothing.
            If lcRtn IsNot Nothing Then
                ' The rows are serialized into byte chunks sized by CHUNK_SIZE, so a long grid
                ' goes out as several pieces.
                lcChunkData = R_Utility.R_GetChunkData(Of GSM01010DocNumGridDTO)(lcRtn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "getDataGridTransNum")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' Sits outside the Try, so the fault it raises is not caught again by the handler above.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Sub Dummy(poPar As List(Of GSM01010DocNumGridDTO)) Implements IGSM01010StreamingService.Dummy

    End Sub

End Class
