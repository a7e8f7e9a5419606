' Streams the property and vendor lookups and the ordering transaction report for OSR00100 as WCF
' messages. Each function fills an OSR00100DTO from named streaming-context values and calls the
' matching method on a new OSR00100CLS. It then turns the returned list into byte arrays with
' R_BackGlobalVar.CHUNK_SIZE and writes them to a Message labelled with the function's name.
' Errors are gathered in an R_Exception and passed to ConvertAndThrowToServiceExceptionIfErrors
' after the Try block, so a failure in any step ends up at that single call.
Imports OSR00100Back
Imports R_BackEnd
Imports R_Common
Imports OSR00100Common

Public Class OSR00100StreamingService : Implements IOSR00100StreamingService
    ''' <summary>
    ''' Takes only company ID and user login from the context. A Nothing list from
    ''' OSR00100CLS.GetCmbProperty leaves the returned Message as Nothing.
    ''' </summary>
    Public Function GetCmbProperty() As System.ServiceModel.Channels.Message Implements IXVEVIK.IOSR00100StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        Dim loCls As New OSR00100CLS
        Dim loByteData As List(Of Byte())
        Dim loParam As OSR00100DTO
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        loParam = New OSR00100DTO
        Dim loReturn As List(Of OSR00100CommonDTO)

        Try
            With loParam
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CUSER_LOGIN = R_Utility.R_GetStreamingContext("CUSER_LOGIN")
            End With

            loReturn = loCls.GetCmbProperty(loParam)

            If loReturn IsNot Nothing Then
                loByteData = R_Utility.R_GetChunkData(loReturn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loByteData.AsEnumerable(), "GetCmbProperty")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    ''' <summary>
    ''' Unlike the two lookups, this report sends the back-end result straight into chunking, with
    ''' no Nothing check in between.
    ''' </summary>
    Public Function getOrderingTransactionReport() As System.ServiceModel.Channels.Message Implements IXVEVIK.IOSR00100StreamingService.getOrderingTransactionReport
        Dim loEx As New R_Exception
        Dim loCls As New OSR00100CLS
        Dim loByteData As List(Of Byte())
        Dim loPrm As New OSR00100DTO
        Dim loReturn As New List(Of OSR00100CommonDTO)
        Dim loResult As System.ServiceModel.Channels.Message = Nothing

        Try
            With loPrm
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CVENDOR_ID = R_Utility.R_GetStreamingContext("CVENDOR_ID")
                ' Period bounds and transaction status are read from the context as they stand and
                ' passed on unchanged; no parsing, ordering or range check happens in this method.
                .CPERIOD_FROM = R_Utility.R_GetStreamingContext("CPERIOD_FROM")
                .CPERIOD_TO = R_Utility.R_GetStreamingContext("CPERIOD_TO")
                .CTRANSACTION_STATUS = R_Utility.R_GetStreamingContext("CTRANSACTION_STATUS")
            End With

            loReturn = loCls.getOrderingTransactionReport(loPrm)

            ' The Message label is "getOrderingTransactionReport", matching this function's name
            ' including its lowercase first letter.
            loByteData = R_Utility.R_GetChunkData(loReturn, R_BackGlobalVar.CHUNK_SIZE)
            loResult = R_StreamUtility(Of Byte()).WriteToMessage(loByteData.AsEnumerable(), "getOrderingTransactionReport")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function GetCmbVendor() As System.ServiceModel.Channels.Message Implements IXVEVIK.IOSR00100StreamingService.GetCmbVendor
        Dim loEx As New R_Exception
        Dim loCls As New OSR00100CLS
        Dim loByteData As List(Of Byte())
        Dim loParam As OSR00100DTO
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        loParam = New OSR00100DTO
        Dim loReturn As List(Of OSR00100CommonDTO)

        Try
            With loParam
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                ' CFILTER is forwarded as read, together with company and property, to
                ' OSR00100CLS.GetCmbVendor; a Nothing result yields a Nothing Message.
                .CFILTER = R_Utility.R_GetStreamingContext("CFILTER")
            End With

            loReturn = loCls.GetCmbVendor(loParam)

            If loReturn IsNot Nothing Then
                loByteData = R_Utility.R_GetChunkData(loReturn, R_BackGlobalVar.CHUNK_SIZE)
                loResult = R_StreamUtility(Of Byte()).WriteToMessage(loByteData.AsEnumerable(), "GetCmbVendor")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

End Class
