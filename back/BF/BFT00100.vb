Imports IXVEVIKBack

Namespace BFT00100Common

    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A row of the booking calendar's lists: bookings, facilities, venues, days of a month, slots of a day, tenants.</summary>
    Public Class BFT00100CommonDTO
        Inherits BFBookingRow
    End Class

End Namespace

Namespace BFT00100Back

    ''' <summary>A booking (CPROPERTY_ID, CBOOKING_NO) of the booking calendar, and the calendar's inputs.</summary>
    Public Class BFT00100DTO
        Inherits BFBookingFilter
        Public Property CPROGRAM_ID As String
    End Class

    Public Class BFT00100CLS

        Public Function R_GetRecord(poEntity As BFT00100DTO) As BFT00100DTO
            Return DbHelper.GetRecord(Of BFT00100DTO)(BOOKING_BY_NO, poEntity)
        End Function

        ''' <summary>The booking holding the venue on CBOOKING_DATE at CBOOKING_START_TIME; an error when the slot is free.</summary>
        Public Function getHintInfo4(poEntity As BFT00100DTO) As BFT00100DTO
            Return DbHelper.GetRecord(Of BFT00100DTO)(BOOKING_AT_TIME, poEntity)
        End Function

        Public Sub doRapidCancel(poEntity As BFT00100DTO)
            CancelBooking(poEntity)
        End Sub

        Public Function getBookingList(poEntity As BFT00100DTO) As List(Of BFT00100Common.BFT00100CommonDTO)
            Return DbHelper.Query(Of BFT00100Common.BFT00100CommonDTO)(
                BOOKING_SELECT & "WHERE B.CPROPERTY_ID = @CPROPERTY_ID ORDER BY B.CBOOKING_DATE, B.CBOOKING_START_TIME, B.CBOOKING_NO", poEntity)
        End Function

        Public Function GetCmbProperty(poEntity As BFT00100DTO) As List(Of BFT00100Common.ComboBoxDTO)
            Return DbHelper.Query(Of BFT00100Common.ComboBoxDTO)(DbHelper.COMPANY_PROPERTY_LIST, poEntity)
        End Function

        Public Function getCmbFacilityList4(poEntity As BFT00100DTO) As List(Of BFT00100Common.BFT00100CommonDTO)
            Return DbHelper.Query(Of BFT00100Common.BFT00100CommonDTO)(FACILITY_LIST, poEntity)
        End Function

        Public Function getCmbVenueList4(poEntity As BFT00100DTO) As List(Of BFT00100Common.BFT00100CommonDTO)
            Return DbHelper.Query(Of BFT00100Common.BFT00100CommonDTO)(VENUE_LIST, poEntity)
        End Function

        Public Function getViewList4(poEntity As BFT00100DTO) As List(Of BFT00100Common.BFT00100CommonDTO)
            Return DbHelper.Query(Of BFT00100Common.BFT00100CommonDTO)(MONTH_VIEW, poEntity)
        End Function

    End Class

End Namespace
