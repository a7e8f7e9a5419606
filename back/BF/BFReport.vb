Namespace IXVEVIKBack

    ''' <summary>
    ''' The inputs of the booking reports (BFR00100, BFR00200, BFR00300): the facilities CFACILITY_LIST (codes, comma-separated),
    ''' the facility list's program and active flag, and which booking statuses (all, or new, open, used, expired, cancelled)
    ''' and payment statuses (all, or paid, unpaid: LPAID of the row) to show.
    ''' </summary>
    Public Class BFReportFilter
        Inherits BFBookingFilter
        Public Property CFACILITY_LIST As String
        Public Property CPROGRAM_ID As String
        Public Property LACTIVE As Boolean
        Public Property LALL_BOOKING_STATUS As Boolean
        Public Property LNEW As Boolean
        Public Property LOPEN As Boolean
        Public Property LUSED As Boolean
        Public Property LEXPIRED As Boolean
        Public Property LCANCELLED As Boolean
        Public Property LALL_PAYMENT_STATUS As Boolean
        Public Property LUNPAID As Boolean
    End Class

    ''' <summary>The conditions the booking reports put on BF_BOOKING B.</summary>
    Friend Module BFReport

        ''' <summary>Bookings of the property, of the facilities in CFACILITY_LIST, when the user CUSER_ID (if given) sees the property.</summary>
        Public Const REPORT_BOOKINGS As String = BOOKING_SELECT & "WHERE B.CPROPERTY_ID = @CPROPERTY_ID " &
            "AND instr(',' || @CFACILITY_LIST || ',', ',' || B.CFACILITY_CODE || ',') > 0 AND (@CUSER_ID IS NULL OR EXISTS " &
            "(SELECT 1 FROM USER_PROPERTY U WHERE U.CUSER_ID = @CUSER_ID AND U.CPROPERTY_ID = B.CPROPERTY_ID)) "

        ''' <summary>The booking and payment statuses asked for.</summary>
        Public Const STATUS_FILTER As String =
            "AND (@LALL_BOOKING_STATUS OR (@LNEW AND B.CSTATUS = 'NEW') OR (@LOPEN AND B.CSTATUS = 'OPEN') OR (@LUSED AND B.CSTATUS = 'USED') " &
            "OR (@LEXPIRED AND B.CSTATUS = 'EXPIRED') OR (@LCANCELLED AND B.CSTATUS = 'CANCELLED')) " &
            "AND (@LALL_PAYMENT_STATUS OR (@LPAID AND B.LPAID = 1) OR (@LUNPAID AND B.LPAID = 0)) "

        Public Const REPORT_ORDER As String = "ORDER BY B.CFACILITY_CODE, B.CBOOKING_DATE, B.CBOOKING_START_TIME, B.CBOOKING_NO"

        ''' <summary>The property's facilities, only the active ones when LACTIVE, as CFACILITY_CODE / CFACILITY_NAME.</summary>
        Public Const REPORT_FACILITY_LIST As String =
            "SELECT CFACILITY_CODE, CFACILITY_NAME FROM BF_FACILITY WHERE CPROPERTY_ID = @CPROPERTY_ID AND (LACTIVE = 1 OR NOT @LACTIVE) ORDER BY CFACILITY_CODE"

    End Module

End Namespace
