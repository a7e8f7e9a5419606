Imports IXVEVIKBack

Namespace BFI00100Common

    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A row of the booking inquiry's lists: bookings, facilities, venues, days of a month.</summary>
    Public Class BFI00100CommonDTO
        Inherits BFBookingRow
    End Class

End Namespace

Namespace BFI00100Back

    ''' <summary>
    ''' A booking (CPROPERTY_ID, CBOOKING_NO) of the inquiry, and the inquiry's inputs: a facility or all of them
    ''' (LALL_FACILITY), booking dates CFROM_DATE to CTO_DATE (yyyyMMdd) and which statuses (open, used, expired) to show.
    ''' </summary>
    Public Class BFI00100DTO
        Inherits BFBookingFilter
        Public Property LALL_FACILITY As Boolean
        Public Property CFROM_DATE As String
        Public Property CTO_DATE As String
        Public Property LOPEN_STATUS As Boolean
        Public Property LUSED_STATUS As Boolean
        Public Property LEXPIRED_STATUS As Boolean
    End Class

    Public Class BFI00100CLS

        Public Function R_GetRecord(poEntity As BFI00100DTO) As BFI00100DTO
            Return DbHelper.GetRecord(Of BFI00100DTO)(BOOKING_BY_NO, poEntity)
        End Function

        ''' <summary>The booking holding the venue on CBOOKING_DATE at CBOOKING_START_TIME; an error when the slot is free.</summary>
        Public Function getHintInfo4(poEntity As BFI00100DTO) As BFI00100DTO
            Return DbHelper.GetRecord(Of BFI00100DTO)(BOOKING_AT_TIME, poEntity)
        End Function

        Public Function getBookingInquiryList(poEntity As BFI00100DTO) As List(Of BFI00100Common.BFI00100CommonDTO)
            Return DbHelper.Query(Of BFI00100Common.BFI00100CommonDTO)(
                BOOKING_SELECT & "WHERE B.CPROPERTY_ID = @CPROPERTY_ID AND (@LALL_FACILITY OR B.CFACILITY_CODE = @CFACILITY_CODE) " &
                "AND B.CBOOKING_DATE BETWEEN @CFROM_DATE AND @CTO_DATE AND ((@LOPEN_STATUS AND B.CSTATUS = 'OPEN') " &
                "OR (@LUSED_STATUS AND B.CSTATUS = 'USED') OR (@LEXPIRED_STATUS AND B.CSTATUS = 'EXPIRED')) " &
                "ORDER BY B.CBOOKING_DATE, B.CBOOKING_START_TIME, B.CBOOKING_NO", poEntity)
        End Function

        Public Function getViewList4(poEntity As BFI00100DTO) As List(Of BFI00100Common.BFI00100CommonDTO)
            Return DbHelper.Query(Of BFI00100Common.BFI00100CommonDTO)(MONTH_VIEW, poEntity)
        End Function

        Public Function getCmbFacilityList4(poEntity As BFI00100DTO) As List(Of BFI00100Common.BFI00100CommonDTO)
            Return DbHelper.Query(Of BFI00100Common.BFI00100CommonDTO)(FACILITY_LIST, poEntity)
        End Function

        Public Function getCmbVenueList4(poEntity As BFI00100DTO) As List(Of BFI00100Common.BFI00100CommonDTO)
            Return DbHelper.Query(Of BFI00100Common.BFI00100CommonDTO)(VENUE_LIST, poEntity)
        End Function

        Public Function GetCmbProperty(poEntity As BFI00100DTO) As List(Of BFI00100Common.ComboBoxDTO)
            Return DbHelper.Query(Of BFI00100Common.ComboBoxDTO)(DbHelper.COMPANY_PROPERTY_LIST, poEntity)
        End Function

    End Class

End Namespace
