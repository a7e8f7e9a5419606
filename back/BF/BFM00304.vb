Imports IXVEVIKBack

Namespace BFM00300Back

    ''' <summary>
    ''' A venue's availability: its keys and names, a month (CYEAR, CMONTH) or a day (CBOOKING_DATE yyyyMMdd) from a time
    ''' (CBOOKING_START_TIME HH:mm), and the booking holding that slot.
    ''' </summary>
    Public Class BFM00304DTO
        ''' <summary>
        ''' CYEAR and CMONTH feed only getViewList4. CBOOKING_DATE and CBOOKING_START_TIME feed
        ''' getHintInfo4 and getDailyList4.
        ''' </summary>
        Public Property CLANG_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CFACILITY_CODE As String
        Public Property CFACILITY_NAME As String
        Public Property CVENUE_CODE As String
        Public Property CVENUE_NAME As String
        Public Property CYEAR As String
        Public Property CMONTH As String
        Public Property CBOOKING_DATE As String
        Public Property CBOOKING_START_TIME As String
        Public Property CBOOKING_END_TIME As String
        Public Property CBOOKING_NO As String
        Public Property CTENANT_ID As String
        Public Property CTENANT_NAME As String
        Public Property CSTATUS As String
        Public Property NBOOKING_FEE As Decimal
    End Class

    Public Class BFM00304CLS

        ''' <summary>The venue's bookings that hold it (all but the cancelled ones).</summary>
        Private Const VENUE_BOOKINGS As String =
            "B.CPROPERTY_ID = @CPROPERTY_ID AND B.CFACILITY_CODE = @CFACILITY_CODE AND B.CVENUE_CODE = @CVENUE_CODE AND B.CSTATUS <> 'CANCELLED'"

        ''' <summary>The booking holding the venue on CBOOKING_DATE at CBOOKING_START_TIME; an error when the slot is free.</summary>
        Public Function getHintInfo4(poEntity As BFM00304DTO) As BFM00304DTO
            ' The slot test is start <= time < end, compared as text, which orders correctly only
            ' for zero-padded HH:mm. For example, a booking from 09:00 to 11:00 matches 10:30 but
            ' not 11:00.
            Return DbHelper.GetRecord(Of BFM00304DTO)(
                "SELECT B.CPROPERTY_ID, B.CFACILITY_CODE, B.CVENUE_CODE, B.CBOOKING_DATE, B.CBOOKING_START_TIME, B.CBOOKING_END_TIME, B.CBOOKING_NO, " &
                "B.CTENANT_ID, T.CTENANT_NAME, B.CSTATUS, B.NBOOKING_FEE FROM BF_BOOKING B " &
                "LEFT JOIN TENANT T ON T.CPROPERTY_ID = B.CPROPERTY_ID AND T.CTENANT_ID = B.CTENANT_ID WHERE " & VENUE_BOOKINGS &
                " AND B.CBOOKING_DATE = @CBOOKING_DATE AND B.CBOOKING_START_TIME <= @CBOOKING_START_TIME AND B.CBOOKING_END_TIME > @CBOOKING_START_TIME", poEntity)
        End Function

        Public Function getCmbFacilityList4(poEntity As BFM00304DTO) As List(Of BFM00300Common.BFM00300CommonDTO)
            ' Lists only active facilities of the property, with code and name alone.
            Return DbHelper.Query(Of BFM00300Common.BFM00300CommonDTO)(
                "SELECT CFACILITY_CODE, CFACILITY_NAME FROM BF_FACILITY WHERE CPROPERTY_ID = @CPROPERTY_ID AND LACTIVE = 1 ORDER BY CFACILITY_CODE", poEntity)
        End Function

        Public Function getCmbVenueList4(poEntity As BFM00304DTO) As List(Of BFM00300Common.BFM00300CommonDTO)
            ' Lists only the active venues of the chosen facility.
            Return DbHelper.Query(Of BFM00300Common.BFM00300CommonDTO)(
                "SELECT CVENUE_CODE, CVENUE_NAME FROM BF_VENUE WHERE CPROPERTY_ID = @CPROPERTY_ID AND CFACILITY_CODE = @CFACILITY_CODE AND LACTIVE = 1 " &
                "ORDER BY CVENUE_CODE", poEntity)
        End Function

        ''' <summary>The days of the month that have bookings of the venue, with how many.</summary>
        Public Function getViewList4(poEntity As BFM00304DTO) As List(Of BFM00300Common.BFM00300CommonDTO)
            ' The first six characters of the yyyyMMdd date are compared with the year and month,
            ' both cast to integers and zero-padded. So CMONTH "3" and "03" both match month 03.
            ' NBOOKING_COUNT counts bookings per day, not slots.
            Return DbHelper.Query(Of BFM00300Common.BFM00300CommonDTO)(
                "SELECT B.CBOOKING_DATE, COUNT(*) AS NBOOKING_COUNT FROM BF_BOOKING B WHERE " & VENUE_BOOKINGS &
                " AND substr(B.CBOOKING_DATE, 1, 6) = printf('%04d%02d', CAST(@CYEAR AS INTEGER), CAST(@CMONTH AS INTEGER)) " &
                "GROUP BY B.CBOOKING_DATE ORDER BY B.CBOOKING_DATE", poEntity)
        End Function

        ''' <summary>The venue's slots of the day from CBOOKING_START_TIME on, each with the booking holding it, if any.</summary>
        Public Function getDailyList4(poEntity As BFM00304DTO) As List(Of BFM00300Common.BFM00300CommonDTO)
            ' The LEFT JOIN keeps every slot, so free slots come back with no booking fields. The
            ' overlap test (booking start < slot end and booking end > slot start) shows a long
            ' booking on each slot it covers. For example, a 09:00–11:00 booking fills 09:00–10:00
            ' and 10:00–11:00 but not 11:00–12:00. A slot that two bookings overlap appears twice.
            Return DbHelper.Query(Of BFM00300Common.BFM00300CommonDTO)(
                "SELECT S.CSTART_TIME AS CBOOKING_START_TIME, S.CEND_TIME AS CBOOKING_END_TIME, B.CBOOKING_NO, B.CTENANT_ID, T.CTENANT_NAME, " &
                "B.CSTATUS, C.CNAME AS CSTATUS_NAME FROM BF_VENUE_SLOT S " &
                "LEFT JOIN BF_BOOKING B ON " & VENUE_BOOKINGS & " AND B.CBOOKING_DATE = @CBOOKING_DATE " &
                "AND B.CBOOKING_START_TIME < S.CEND_TIME AND B.CBOOKING_END_TIME > S.CSTART_TIME " &
                "LEFT JOIN TENANT T ON T.CPROPERTY_ID = B.CPROPERTY_ID AND T.CTENANT_ID = B.CTENANT_ID " &
                "LEFT JOIN CODE_LIST C ON C.CLANG_ID = @CLANG_ID AND C.CCLASS_ID = 'BF_BOOKING_STATUS' AND C.CCODE = B.CSTATUS " &
                "WHERE S.CPROPERTY_ID = @CPROPERTY_ID AND S.CFACILITY_CODE = @CFACILITY_CODE AND S.CVENUE_CODE = @CVENUE_CODE " &
                "AND S.CSTART_TIME >= IFNULL(@CBOOKING_START_TIME, '') ORDER BY S.CSTART_TIME", poEntity)
        End Function

    End Class

End Namespace
