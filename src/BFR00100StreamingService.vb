' Streams BFR00100 property lists, facility lists and printed report rows to the client as WCF
' Message objects. Each function reads its filter values from the streaming context into a
' BFR00100DTO and calls a new BFR00100CLS. It splits the returned list into byte chunks of
' R_BackGlobalVar.CHUNK_SIZE and writes them into a message named after the operation. Any
' exception along the way is collected in an R_Exception and raised again through
' ConvertAndThrowToServiceExceptionIfErrors after the Try block.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports R_Common
Imports R_BackEnd
Imports BFR00100Common
Imports BFR00100Back

Public Class BFR00100StreamingService
    Implements IBFR00100StreamingService

    Public Function getProperty() As Message Implements IBFR00100StreamingService.getProperty
        Dim lcls As New BFR00100CLS
        Dim loEx As New R_Exception
        ' This empty list is replaced by the back-end result below.
        Dim loResult As New List(Of BFR00100CommonDTO)
        Dim lcResult As New List(Of Byte())
        Dim loMessage As Message = Nothing
        Dim loPar As New BFR00100DTO

        Try
            ' Company and user identify whose properties are listed, and both keys are read from
            ' the streaming context.
            loPar.CCOMPANY_ID = R_Utility.R_GetStreamingContext("CCOMPANY_ID")
            loPar.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")

            loResult = lcls.getProperty(loPar)
            ' The list goes straight to chunking here; there is no Nothing check before it, as
            ' there is in the other streaming services.
            lcResult = R_Utility.R_GetChunkData(Of BFR00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
            ' The message carries the operation name as its label, the same pattern used by every
            ' function in this class.
            loMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcResult.AsEnumerable(), "getProperty")

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loMessage

    End Function
    Public Function getFacilityList() As Message Implements IBFR00100StreamingService.getFacilityList
        Dim lcls As New BFR00100CLS
        Dim loEx As New R_Exception
        Dim loResult As New List(Of BFR00100CommonDTO)
        Dim lcResult As New List(Of Byte())
        Dim loMessage As Message = Nothing
        Dim loPar As New BFR00100DTO

        Try
            loPar.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            ' The culture key is read together with the property, so the facility list depends on
            ' both.
            loPar.CCULTURE_ID = R_Utility.R_GetStreamingContext("CCULTURE_ID")

            loResult = lcls.getFacilityList(loPar)
            lcResult = R_Utility.R_GetChunkData(Of BFR00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
            loMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcResult.AsEnumerable(), "getFacilityList")

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loMessage

    End Function

    Public Function printProcess() As Message Implements IBFR00100StreamingService.printProcess
        Dim lcls As New BFR00100CLS
        Dim loEx As New R_Exception
        Dim loResult As New List(Of BFR00100CommonDTO)
        Dim lcResult As New List(Of Byte())
        Dim loMessage As Message = Nothing
        Dim loPar As New BFR00100DTO

        Try
            ' The report filters are a property, a year and month, a facility list, booking-status
            ' flags, payment-status flags and the user.
            loPar.CPROPERTY_ID = R_Utility.R_GetStreamingContext("CPROPERTY_ID")
            ' Every value comes from the streaming context and is assigned to the DTO property as
            ' read, so each context key must hold a value that property can accept.
            loPar.CYEAR = R_Utility.R_GetStreamingContext("CYEAR")
            loPar.CMONTH = R_Utility.R_GetStreamingContext("CMONTH")
            loPar.CFACILITY_LIST = R_Utility.R_GetStreamingContext("CFACILITY_LIST")
            ' LALL_BOOKING_STATUS is read alongside the individual booking flags; this method does
            ' not combine them.
            loPar.LALL_BOOKING_STATUS = R_Utility.R_GetStreamingContext("LALL_BOOKING_STATUS")
            loPar.LNEW = R_Utility.R_GetStreamingContext("LNEW")
            loPar.LOPEN = R_Utility.R_GetStreamingContext("LOPEN")
            loPar.LUSED = R_Utility.R_GetStreamingContext("LUSED")
            loPar.LEXPIRED = R_Utility.R_GetStreamingContext("LEXPIRED")
            loPar.LCANCELLED = R_Utility.R_GetStreamingContext("LCANCELLED")
            loPar.LPAID = R_Utility.R_GetStreamingContext("LPAID")
            loPar.LUNPAID = R_Utility.R_GetStreamingContext("LUNPAID")
            loPar.CUSER_ID = R_Utility.R_GetStreamingContext("CUSER_ID")
            ' The payment-status flags LPAID and LUNPAID are read above this line, next to the
            ' booking flags, and come before the user key.
            loPar.LALL_PAYMENT_STATUS = R_Utility.R_GetStreamingContext("LALL_PAYMENT_STATUS")

            ' The filled DTO is the only input to printProcess; the rows it returns are streamed
            ' unchanged.
            loResult = lcls.printProcess(loPar)
            lcResult = R_Utility.R_GetChunkData(Of BFR00100CommonDTO)(loResult, R_BackGlobalVar.CHUNK_SIZE)
            loMessage = R_StreamUtility(Of Byte()).WriteToMessage(lcResult.AsEnumerable(), "printProcess")

        Catch ex As Exception
            loEx.Add(ex)
        End Try

        loEx.ConvertAndThrowToServiceExceptionIfErrors()

        Return loMessage

    End Function

End Class
