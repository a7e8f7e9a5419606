' Streams combo-box and configuration lists for BFM00400 to the client as WCF Message objects.
' Each function reads its inputs from the streaming context and not from method parameters. It
' fills a BFM00400DTO, asks a new BFM00400CLS for a list and splits that list into byte chunks of
' R_BackGlobalVar.CHUNK_SIZE. R_StreamUtility then writes the chunks into a message labelled with
' the operation's name. When the back end returns Nothing, no message is built and Nothing is
' returned.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd
Imports BFM00400Common
Imports BFM00400Back

Public Class BFM00400StreamingService
    Implements IBFM00400StreamingService

    Public Function GetCmbProperty() As Message Implements IBFM00400StreamingService.GetCmbProperty
        Dim lcls As New BFM00400CLS
        Dim loEx As New R_Exception
        Dim loResult As List(Of ComboBoxDTO)
        Dim lcResult As List(Of Byte())
        Dim loMessage As Message = Nothing
        Dim loPar As New BFM00400DTO

        Try
            ' Company and user come from the streaming context set by the caller, so the client
            ' must supply both keys before invoking this operation.
            loPar.CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            loPar.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loResult = lcls.GetCmbProperty(loPar)

            ' With no list there is nothing to chunk, so loMessage keeps its Nothing value.
            If loResult IsNot Nothing Then
                ' Chunking turns the list into byte arrays of at most CHUNK_SIZE so a large result
                ' can be streamed in pieces.
                lcResult = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                ' The label given here matches the operation name so the client can match the
                ' stream to the call.
                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcResult.AsEnumerable(), "GetCmbProperty")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loMessage
    End Function

    Public Function GetCmbPaymentGateway() As Message Implements IBFM00400StreamingService.GetCmbPaymentGateway
        Dim lcls As New BFM00400CLS
        Dim loEx As New R_Exception
        Dim loResult As List(Of ComboBoxDTO)
        Dim lcResult As List(Of Byte())
        Dim loMessage As Message = Nothing
        Dim loPar As New BFM00400DTO

        Try
            ' Only the language key is read here, so the gateway list is built from the language
            ' alone.
            loPar.CLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")

            loResult = lcls.GetCmbPaymentGateway(loPar)

            If loResult IsNot Nothing Then
                lcResult = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcResult.AsEnumerable(), "GetCmbPaymentGateway")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loMessage
    End Function


    Public Function getConfigList() As Message Implements IBFM00400StreamingService.getConfigList
        Dim lcls As New BFM00400CLS
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFM00400CommonDTO)
        Dim lcResult As List(Of Byte())
        Dim loMessage As Message = Nothing
        Dim loPar As New BFM00400DTO

        Try
            ' The configuration list is selected by property only.
            loPar.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")

            loResult = lcls.getConfigList(loPar)

            If loResult IsNot Nothing Then
                lcResult = R_Utility.R_GetChunkData(Of BFM00400CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcResult.AsEnumerable(), "getConfigList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loMessage
    End Function


End Class
