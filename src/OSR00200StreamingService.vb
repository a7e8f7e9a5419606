' Streams the property and vendor lookups and the revenue-sharing report for OSR00200 as WCF
' messages. Each function fills an OSR00200DTO from named streaming-context values and calls the
' matching method on a new OSR00200CLS. It then splits the returned list into byte arrays with
' R_BackGlobalVar.CHUNK_SIZE and writes them to a Message labelled with the function's name.
' Exceptions are collected in an R_Exception and raised through
' ConvertAndThrowToServiceExceptionIfErrors after the Try block.
Imports OSR00200Back
Imports R_BackEnd
Imports R_Common
Imports OSR00200Common

Public Class OSR00200StreamingService : Implements IOSR00200StreamingService
    ''' <summary>
    ''' Only company ID and user login are read. A Nothing list from OSR00200CLS.GetCmbProperty
    ''' leaves the returned Message as Nothing.
    ''' </summary>
    Public Function GetCmbProperty() As System.ServiceModel.Channels.Message Implements IXVEVIK.IOSR00200StreamingService.GetCmbProperty
        Dim loEx As New R_Exception
        Dim loCls As New OSR00200CLS
        Dim loByteData As List(Of Byte())
        Dim loParam As OSR00200DTO
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        loParam = New OSR00200DTO
        Dim loReturn As List(Of OSR00200CommonDTO)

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
    ''' Reads company, property, vendor and the period range but, unlike the OSR00100 ordering
    ''' report, no transaction status.
    ''' </summary>
    Public Function getRevenueSharingReport() As System.ServiceModel.Channels.Message Implements IXVEVIK.IOSR00200StreamingService.getRevenueSharingReport
        Dim loEx As New R_Exception
        Dim loCls As New OSR00200CLS
        Dim loByteData As List(Of Byte())
        Dim loPrm As New OSR00200DTO
        Dim loReturn As New List(Of OSR00200CommonDTO)
        Dim loResult As System.ServiceModel.Channels.Message = Nothing

        Try
            With loPrm
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                .CVENDOR_ID = R_Utility.R_GetStreamingContext("CVENDOR_ID")
                ' CPERIOD_FROM and CPERIOD_TO are forwarded exactly as read; nothing in this
                ' method orders or checks them.
                .CPERIOD_FROM = R_Utility.R_GetStreamingContext("CPERIOD_FROM")
                .CPERIOD_TO = R_Utility.R_GetStreamingContext("CPERIOD_TO")
            End With

            loReturn = loCls.getRevenueSharingReport(loPrm)

            ' The report list goes straight into chunking with no Nothing check, unlike the two
            ' lookup functions.
            loByteData = R_Utility.R_GetChunkData(loReturn, R_BackGlobalVar.CHUNK_SIZE)
            loResult = R_StreamUtility(Of Byte()).WriteToMessage(loByteData.AsEnumerable(), "getRevenueSharingReport")
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loResult
    End Function

    Public Function GetCmbVendor() As System.ServiceModel.Channels.Message Implements IXVEVIK.IOSR00200StreamingService.GetCmbVendor
        Dim loEx As New R_Exception
        Dim loCls As New OSR00200CLS
        Dim loByteData As List(Of Byte())
        Dim loParam As OSR00200DTO
        Dim loResult As System.ServiceModel.Channels.Message = Nothing
        loParam = New OSR00200DTO
        Dim loReturn As List(Of OSR00200CommonDTO)

        Try
            With loParam
                .CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
                .CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
                ' CFILTER is forwarded as read, together with company and property, to
                ' OSR00200CLS.GetCmbVendor; a Nothing result gives a Nothing Message.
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
