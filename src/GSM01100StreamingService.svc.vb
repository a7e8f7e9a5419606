' Serves three list lookups as streamed messages. Each method copies its inputs from the streaming
' context into a fresh GSM01100DTO, asks a new GSM01100CLS for a list of GSM01100StreamDTO, splits
' that list into byte chunks of R_BackGlobalVar.CHUNK_SIZE, and wraps the chunks in a message
' tagged with the method's own name. Every call builds its own objects, so no state is shared
' between calls. Errors are gathered in an R_Exception and raised only after the Try block, so the
' caller gets a message, Nothing, or a service exception.
Imports GSM01100Common
Imports R_Common
Imports R_BackEnd

Public Class GSM01100StreamingService
    Implements IGSM01100StreamingService

#Region "UI Plan"

    Public Function GetCmbModule() As System.ServiceModel.Channels.Message Implements IGSM01100StreamingService.GetCmbModule
        Dim loEx As New R_Exception
        Dim loCls As New GSM01100Back.GSM01100CLS
        Dim lcChunkData As List(Of Byte())
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        Dim loPar As New GSM01100Back.GSM01100DTO

        Try
            ' Only CLANG_ID is read from the context, and it is cast to String. Every other field
            ' of loPar keeps the DTO's default value.
            loPar.CLANG_ID = CType(R_Utility.R_GetStreamingContext("CLANG_ID"), String)

            Dim lcRtn As List(Of GSM01100StreamDTO) = loCls.GetCmbModule(loPar)

            ' When the back end returns Nothing, chunking is skipped and loResult stays Nothing.
            ' The caller then receives Nothing rather than an empty message.
            If lcRtn IsNot Nothing Then
                lcChunkData = R_Utility.R_GetChunkData(Of GSM01100StreamDTO)(lcRtn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "GetCmbModule")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        ' This call sits outside the Try, so the exception it raises is not caught and re-added to
        ' loEx. When nothing was collected, execution goes on to return loResult.
        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Function GetTransactionList() As System.ServiceModel.Channels.Message Implements IGSM01100StreamingService.GetTransactionList
        Dim loEx As New R_Exception
        Dim loCls As New GSM01100Back.GSM01100CLS
        Dim lcChunkData As List(Of Byte())
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        Dim loPar As New GSM01100Back.GSM01100DTO

        Try
            ' This method follows the same flow as GetCmbModule. The only value taken from the
            ' context is CPROPERTY_ID.
            loPar.CPROPERTY_ID = CType(R_Utility.R_GetStreamingContext("CPROPERTY_ID"), String)

            Dim lcRtn As List(Of GSM01100StreamDTO) = loCls.GetTransactionList(loPar)

            If lcRtn IsNot Nothing Then
                lcChunkData = R_Utility.R_GetChunkData(Of GSM01100StreamDTO)(lcRtn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "GetTransactionList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

    Public Function GetCmbProperty() As System.ServiceModel.Channels.Message Implements IGSM01100StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        Dim loCls As New GSM01100Back.GSM01100CLS
        Dim lcChunkData As List(Of Byte())
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        Dim loPar As New GSM01100Back.GSM01100DTO

        Try
            ' Both company and user are taken from the context here. The tag given to
            ' WriteToMessage below matches the method name, as it does in the other two methods.
            loPar.CCOMPANY_ID = CType(R_Utility.R_GetStreamingContext("CCOMPANY_ID"), String)
            loPar.CUSER_ID = CType(R_Utility.R_GetStreamingContext("CUSER_ID"), String)

            Dim lcRtn As List(Of GSM01100StreamDTO) = loCls.GetCmbProperty(loPar)

            If lcRtn IsNot Nothing Then
                lcChunkData = R_Utility.R_GetChunkData(Of GSM01100StreamDTO)(lcRtn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(lcChunkData, "GetCmbProperty")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()
        Return loResult
    End Function

#End Region
End Class
