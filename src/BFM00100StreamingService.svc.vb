' Streams combo-box lists for BFM00100. Each operation reads its inputs by key from the streaming
' context and asks a new BFM00100CLS for a list of BFM00100CommonDTO. When the list is not
' Nothing, it is packed into CHUNK_SIZE byte chunks and written to a Message named after the
' operation. Errors are held in an R_Exception and rethrown as a service exception after the Try
' block.
Imports R_Common
Imports BFM00100Back
Imports BFM00100Common
Imports System.ServiceModel
Imports R_BackEnd

Public Class BFM00100StreamingService
    Implements IBFM00100StreamingService

    Public Function GetCmbPaymentGateway() As System.ServiceModel.Channels.Message Implements IBFM00100StreamingService.GetCmbPaymentGateway
        Dim lcCLANG_ID As String
        Dim loException As New R_Exception
        Dim loObj As New BFM00100Back.BFM00100CLS
        Dim loStreamChunk As List(Of Byte())
        Dim loRtn As System.ServiceModel.Channels.Message = Nothing
        Dim loRtnBFM00100 As List(Of BFM00100CommonDTO)

        Try
            ' Only the language key is read, and it reaches the back end as a plain string rather
            ' than inside a DTO.
            lcCLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")
            loRtnBFM00100 = loObj.GetCmbPaymentGateway(lcCLANG_ID)

            If loRtnBFM00100 IsNot Nothing Then
                loStreamChunk = R_Utility.R_GetChunkData(Of BFM00100CommonDTO)(loRtnBFM00100, R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage((From lrData In loStreamChunk Select lrData), "GetCmbPaymentGateway")
            End If

        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

    Public Function GetCmbProperty() As System.ServiceModel.Channels.Message Implements IBFM00100StreamingService.GetCmbProperty
        Dim loException As New R_Exception
        Dim loObj As New BFM00100Back.BFM00100CLS
        Dim loStreamChunk As List(Of Byte())
        Dim loRtn As System.ServiceModel.Channels.Message = Nothing
        Dim loRtnBFM00100 As List(Of BFM00100CommonDTO)
        Dim loPar As New BFM00100DTO

        Try
            ' Company and user are the only fields set, so everything else in loPar keeps its
            ' default.
            loPar.CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            loPar.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loRtnBFM00100 = loObj.GetCmbProperty(loPar)

            ' When the back end returns Nothing, no message is built and the method returns
            ' Nothing.
            If loRtnBFM00100 IsNot Nothing Then
                loStreamChunk = R_Utility.R_GetChunkData(Of BFM00100CommonDTO)((loRtnBFM00100), R_BackGlobalVar.CHUNK_SIZE)
                loRtn = R_StreamUtility(Of Byte()).WriteToMessage((From lrData In loStreamChunk Select lrData), "GetCmbProperty")
            End If

        Catch ex As Exception
            loException.Add(ex)
        End Try

        loException.ConvertAndThrowToServiceExceptionIfErrors()
        Return loRtn
    End Function

End Class
