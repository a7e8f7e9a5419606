' Streams BFR00200 property combo entries, facility lists and report rows to the client as WCF
' Message objects. Each function reads its inputs from the streaming context into a BFR00200DTO
' and calls a new BFR00200CLS. When a list comes back, it is split into byte chunks of
' R_BackGlobalVar.CHUNK_SIZE and written into a message labelled with the operation's name. When
' the back end returns Nothing, the function returns Nothing and sends no message. Exceptions are
' collected in an R_Exception and raised again after the Try block.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd
Imports BFR00200Common
Imports BFR00200Back

Public Class BFR00200StreamingService
    Implements IBFR00200StreamingService

    Public Function GetCmbProperty() As Message Implements IBFR00200StreamingService.GetCmbProperty
        Dim lcls As New BFR00200CLS
        Dim loEx As New R_Exception
        Dim loResult As List(Of ComboBoxDTO)
        Dim lcResult As List(Of Byte())
        Dim loMessage As Message = Nothing
        Dim loPar As New BFR00200DTO

        Try
            ' Company and user select which properties the combo lists, so the client must set
            ' both context keys first.
            loPar.CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            loPar.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loResult = lcls.GetCmbProperty(loPar)

            ' A Nothing result skips chunking and leaves loMessage as Nothing, which is returned
            ' after the error check.
            If loResult IsNot Nothing Then
                lcResult = R_Utility.R_GetChunkData(Of ComboBoxDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcResult.AsEnumerable(), "GetCmbProperty")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loMessage
    End Function

    Public Function getFacilityList() As Message Implements IBFR00200StreamingService.getFacilityList
        Dim lcls As New BFR00200CLS
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFR00200CommonDTO)
        Dim lcResult As List(Of Byte())
        Dim loMessage As Message = Nothing
        Dim loPar As New BFR00200DTO

        Try
            ' The facility list is filtered by property, language, program and active flag, and
            ' all four are read from the streaming context.
            loPar.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loPar.CLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")
            loPar.CPROGRAM_ID = R_Utility.R_GetStreamingContext("CPROGRAM_ID")
            ' LACTIVE is assigned as read, so the context must hold a value the DTO property
            ' accepts.
            loPar.LACTIVE = R_Utility.R_GetStreamingContext("LACTIVE")

            loResult = lcls.getFacilityList(loPar)

            If loResult IsNot Nothing Then
                lcResult = R_Utility.R_GetChunkData(Of BFR00200CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcResult.AsEnumerable(), "getFacilityList")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loMessage
    End Function


    Public Function getReport() As Message Implements IBFR00200StreamingService.getReport
        Dim lcls As New BFR00200CLS
        Dim loEx As New R_Exception
        Dim loResult As List(Of BFR00200CommonDTO)
        Dim lcResult As List(Of Byte())
        Dim loMessage As Message = Nothing
        Dim loPar As New BFR00200DTO

        Try
            ' The report takes a date range instead of a year and month, plus the same booking and
            ' payment status flags as the facility report.
            loPar.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            loPar.CFROM_DATE = R_Utility.R_GetStreamingContext("CFROM_DATE")
            loPar.CTO_DATE = R_Utility.R_GetStreamingContext("CTO_DATE")
            loPar.CFACILITY_LIST = R_Utility.R_GetStreamingContext("CFACILITY_LIST")
            loPar.LALL_BOOKING_STATUS = R_Utility.R_GetStreamingContext("LALL_BOOKING_STATUS")
            loPar.LNEW = R_Utility.R_GetStreamingContext("LNEW")
            loPar.LOPEN = R_Utility.R_GetStreamingContext("LOPEN")
            loPar.LUSED = R_Utility.R_GetStreamingContext("LUSED")
            loPar.LEXPIRED = R_Utility.R_GetStreamingContext("LEXPIRED")
            loPar.LCANCELLED = R_Utility.R_GetStreamingContext("LCANCELLED")
            ' LALL_PAYMENT_STATUS is read here together with the individual LPAID and LUNPAID
            ' flags below it.
            loPar.LALL_PAYMENT_STATUS = R_Utility.R_GetStreamingContext("LALL_PAYMENT_STATUS")
            loPar.LPAID = R_Utility.R_GetStreamingContext("LPAID")
            loPar.LUNPAID = R_Utility.R_GetStreamingContext("LUNPAID")
            loPar.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")
            loPar.CLANG_ID = R_Utility.R_GetStreamingContext("CLANG_ID")
            ' The language and tenant-status keys extend the filter beyond the booking and payment
            ' flags.
            loPar.CTENANT_STATUS = R_Utility.R_GetStreamingContext("CTENANT_STATUS")

            loResult = lcls.getReport(loPar)
            ' When the back end returns no list, the report call ends without a message.
            If loResult IsNot Nothing Then
                lcResult = R_Utility.R_GetChunkData(Of BFR00200CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)

                ' The "getReport" label ties the stream to this operation on the client side.
                loMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcResult.AsEnumerable(), "getReport")
            End If
        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loMessage
    End Function

End Class
