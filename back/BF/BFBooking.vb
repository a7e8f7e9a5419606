Namespace IXVEVIKBack

    ''' <summary>
    ''' A booking of a venue as the booking programs (BFT00100, BFT00103, BFI00100) read it: its columns (dates yyyyMMdd,
    ''' times HH:mm), the names of its facility, venue, tenant and status, and the columns of their lists (a day of the
    ''' month view with its NBOOKING_COUNT, a slot of the day with LAVAILABLE).
    ''' </summary>
    Public Class BFBookingRow
        Public Property CPROPERTY_ID As String
        Public Property CBOOKING_NO As String
        Public Property CFACILITY_CODE As String
        Public Property CFACILITY_NAME As String
        Public Property CVENUE_CODE As String
        Public Property CVENUE_NAME As String
        Public Property CTENANT_ID As String
        Public Property CTENANT_NAME As String
        Public Property CBOOKING_DATE As String
        Public Property CBOOKING_START_TIME As String
        Public Property CBOOKING_END_TIME As String
        Public Property CSTATUS As String
        Public Property CSTATUS_NAME As String
        Public Property CFEE_TYPE As String
        Public Property NBOOKING_FEE As Decimal
        Public Property NVAT_AMOUNT As Decimal
        Public Property NTOTAL_AMOUNT As Decimal
        Public Property CPAYMENT_TYPE As String
        Public Property LPAID As Boolean
        Public Property NBOOKING_COUNT As Integer
        Public Property LAVAILABLE As Boolean
    End Class

    ''' <summary>The inputs of the booking calendar and inquiry: company, user, language and a month (CYEAR, CMONTH).</summary>
    Public Class BFBookingFilter
        Inherits BFBookingRow
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CLANG_ID As String
        Public Property CYEAR As String
        Public Property CMONTH As String
    End Class

    ''' <summary>What the booking programs share: their queries on BF_BOOKING, its numbering and its status changes.</summary>
    Friend Module BFBooking

        ''' <summary>Bookings with their names; the status name in the language @CLANG_ID.</summary>
        Public Const BOOKING_SELECT As String =
            "SELECT B.CPROPERTY_ID, B.CBOOKING_NO, B.CFACILITY_CODE, F.CFACILITY_NAME, B.CVENUE_CODE, V.CVENUE_NAME, B.CTENANT_ID, T.CTENANT_NAME, " &
            "B.CBOOKING_DATE, B.CBOOKING_START_TIME, B.CBOOKING_END_TIME, B.CSTATUS, S.CNAME AS CSTATUS_NAME, B.CFEE_TYPE, B.NBOOKING_FEE, " &
            "B.NVAT_AMOUNT, B.NTOTAL_AMOUNT, B.CPAYMENT_TYPE, B.LPAID FROM BF_BOOKING B " &
            "LEFT JOIN BF_FACILITY F ON F.CPROPERTY_ID = B.CPROPERTY_ID AND F.CFACILITY_CODE = B.CFACILITY_CODE " &
            "LEFT JOIN BF_VENUE V ON V.CPROPERTY_ID = B.CPROPERTY_ID AND V.CFACILITY_CODE = B.CFACILITY_CODE AND V.CVENUE_CODE = B.CVENUE_CODE " &
            "LEFT JOIN TENANT T ON T.CPROPERTY_ID = B.CPROPERTY_ID AND T.CTENANT_ID = B.CTENANT_ID " &
            "LEFT JOIN CODE_LIST S ON S.CLANG_ID = @CLANG_ID AND S.CCLASS_ID = 'BF_BOOKING_STATUS' AND S.CCODE = B.CSTATUS "

        Public Const BOOKING_BY_NO As String = BOOKING_SELECT & "WHERE B.CPROPERTY_ID = @CPROPERTY_ID AND B.CBOOKING_NO = @CBOOKING_NO"

        ''' <summary>The venue's bookings that hold it (all but the cancelled ones).</summary>
        Private Const VENUE_HELD As String =
            "B.CPROPERTY_ID = @CPROPERTY_ID AND B.CFACILITY_CODE = @CFACILITY_CODE AND B.CVENUE_CODE = @CVENUE_CODE AND B.CSTATUS <> 'CANCELLED'"

        ''' <summary>The booking holding the venue on CBOOKING_DATE at CBOOKING_START_TIME (a calendar cell's hint).</summary>
        Public Const BOOKING_AT_TIME As String = BOOKING_SELECT & "WHERE " & VENUE_HELD &
            " AND B.CBOOKING_DATE = @CBOOKING_DATE AND B.CBOOKING_START_TIME <= @CBOOKING_START_TIME AND B.CBOOKING_END_TIME > @CBOOKING_START_TIME"

        ''' <summary>A venue's month (CYEAR, CMONTH): the days it is booked, with how many bookings.</summary>
        Public Const MONTH_VIEW As String =
            "SELECT B.CBOOKING_DATE, COUNT(*) AS NBOOKING_COUNT FROM BF_BOOKING B WHERE " & VENUE_HELD &
            " AND substr(B.CBOOKING_DATE, 1, 6) = printf('%04d%02d', CAST(@CYEAR AS INTEGER), CAST(@CMONTH AS INTEGER)) " &
            "GROUP BY B.CBOOKING_DATE ORDER BY B.CBOOKING_DATE"

        ''' <summary>A venue's slots on CBOOKING_DATE, each with the booking other than @CBOOKING_NO that holds it, if any.</summary>
        Public Const DAY_SLOTS As String =
            "SELECT S.CSTART_TIME AS CBOOKING_START_TIME, S.CEND_TIME AS CBOOKING_END_TIME, B.CBOOKING_NO, B.CSTATUS, " &
            "B.CBOOKING_NO IS NULL AS LAVAILABLE FROM BF_VENUE_SLOT S LEFT JOIN BF_BOOKING B ON " & VENUE_HELD &
            " AND B.CBOOKING_DATE = @CBOOKING_DATE AND B.CBOOKING_START_TIME < S.CEND_TIME AND B.CBOOKING_END_TIME > S.CSTART_TIME " &
            "AND B.CBOOKING_NO <> IFNULL(@CBOOKING_NO, '') " &
            "WHERE S.CPROPERTY_ID = @CPROPERTY_ID AND S.CFACILITY_CODE = @CFACILITY_CODE AND S.CVENUE_CODE = @CVENUE_CODE "

        ''' <summary>The property's active facilities, as CFACILITY_CODE / CFACILITY_NAME.</summary>
        Public Const FACILITY_LIST As String =
            "SELECT CFACILITY_CODE, CFACILITY_NAME FROM BF_FACILITY WHERE CPROPERTY_ID = @CPROPERTY_ID AND LACTIVE = 1 ORDER BY CFACILITY_CODE"

        ''' <summary>The facility's active venues, as CVENUE_CODE / CVENUE_NAME.</summary>
        Public Const VENUE_LIST As String =
            "SELECT CVENUE_CODE, CVENUE_NAME FROM BF_VENUE WHERE CPROPERTY_ID = @CPROPERTY_ID AND CFACILITY_CODE = @CFACILITY_CODE AND LACTIVE = 1 " &
            "ORDER BY CVENUE_CODE"

        ''' <summary>Refuses a booking of the venue from CBOOKING_START_TIME to CBOOKING_END_TIME that another booking holds.</summary>
        Public Sub CheckVenueFree(poEntity As Object)
            If DbHelper.Query(Of BFValue(Of Integer))("SELECT 1 AS VALUE FROM BF_BOOKING B WHERE " & VENUE_HELD & " AND B.CBOOKING_NO <> IFNULL(@CBOOKING_NO, '') " &
                "AND B.CBOOKING_DATE = @CBOOKING_DATE AND B.CBOOKING_START_TIME < @CBOOKING_END_TIME AND B.CBOOKING_END_TIME > @CBOOKING_START_TIME",
                poEntity).Count > 0 Then Throw New Exception("The venue is already booked at that time.")
        End Sub

        ''' <summary>The property's next number of pcColumn in pcTable: pcPrefix and six digits, one past the highest so far.</summary>
        Public Function NextNumber(pcTable As String, pcColumn As String, pcPrefix As String, poEntity As Object) As String
            Return Scalar(Of String)($"SELECT printf('{pcPrefix}%06d', IFNULL(MAX(CAST(substr({pcColumn}, {pcPrefix.Length + 1}) AS INTEGER)), 0) + 1) AS VALUE " &
                                     $"FROM {pcTable} WHERE CPROPERTY_ID = @CPROPERTY_ID AND {pcColumn} LIKE '{pcPrefix}%'", poEntity)
        End Function

        ''' <summary>Runs "UPDATE pcTable SET pcSet" on the row pcWhere selects when its CSTATUS is one of pcFrom; else refuses with pcRefusal.</summary>
        Public Sub ChangeStatus(pcTable As String, pcWhere As String, pcSet As String, pcFrom As String, pcRefusal As String, poEntity As Object)
            If DbHelper.Execute($"UPDATE {pcTable} SET {pcSet} WHERE {pcWhere} AND CSTATUS IN ({pcFrom})", poEntity) > 0 Then Return
            If DbHelper.Query(Of BFValue(Of Integer))($"SELECT 1 AS VALUE FROM {pcTable} WHERE {pcWhere}", poEntity).Count = 0 Then Throw New Exception("Record not found.")
            Throw New Exception(pcRefusal)
        End Sub

        ''' <summary>Cancels the booking CBOOKING_NO of the property; only a new or open one.</summary>
        Public Sub CancelBooking(poEntity As Object)
            ChangeStatus("BF_BOOKING", BOOKING_KEY, "CSTATUS = 'CANCELLED'", "'NEW', 'OPEN'", "Only a new or open booking can be cancelled.", poEntity)
        End Sub

        Public Const BOOKING_KEY As String = "CPROPERTY_ID = @CPROPERTY_ID AND CBOOKING_NO = @CBOOKING_NO"

    End Module

End Namespace
