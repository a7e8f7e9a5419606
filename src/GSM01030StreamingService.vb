Imports GSM01000Back
Imports R_Common
Imports R_BackEnd

''' <summary>
''' Streams the transaction parameters of the company in the streaming context.
''' </summary>
Public Class GSM01030StreamingService
    Implements IGSM01030StreamingService

    ''' <summary>
    ''' Only CCOMPANY_ID is read from the streaming context; every other parameter field keeps its
    ''' default.
    ''' </summary>
    Public Function getTransParam() As System.ServiceModel.Channels.Message Implements IGSM01030StreamingService.getTransParam
        Dim loEx As New R_Exception
        Dim loCls As New GSM01030Cls
        Dim lcChunkData As List(Of Byte())
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        Dim loPar As New GSM01030ParamDTO

        Try
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)

            ' The parameter is a GSM01030ParamDTO while the rows are GSM01030CmbDTO, the type the
            ' chunk call below must use.
            Dim lcRtn As List(Of GSM01030CmbDTO) = loCls.getTransParam(loPar)

            ' A Nothing list leaves loResult as Nothing, so no message is sent.
            If lcRtn IsNot Nothing Then
                lcChunkData = R_Utility.R_GetChunkData(Of GSM01030CmbDTO)(lcRtn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "getTransParam")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

End Class
