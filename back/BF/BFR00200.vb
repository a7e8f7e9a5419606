Imports IXVEVIKBack

Namespace BFR00200Common

    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A row of the booking report or of the facility list.</summary>
    Public Class BFR00200CommonDTO
        Inherits BFBookingRow
    End Class

End Namespace

Namespace BFR00200Back

    ''' <summary>The report's inputs: a property, booking dates CFROM_DATE to CTO_DATE (yyyyMMdd), facilities, statuses and the tenants' status.</summary>
    Public Class BFR00200DTO
        Inherits BFReportFilter
        Public Property CFROM_DATE As String
        Public Property CTO_DATE As String
        Public Property CTENANT_STATUS As String
    End Class

    Public Class BFR00200CLS

        Public Function GetCmbProperty(poEntity As BFR00200DTO) As List(Of BFR00200Common.ComboBoxDTO)
            Return DbHelper.Query(Of BFR00200Common.ComboBoxDTO)(DbHelper.COMPANY_PROPERTY_LIST, poEntity)
        End Function

        Public Function getFacilityList(poEntity As BFR00200DTO) As List(Of BFR00200Common.BFR00200CommonDTO)
            Return DbHelper.Query(Of BFR00200Common.BFR00200CommonDTO)(REPORT_FACILITY_LIST, poEntity)
        End Function

        ''' <summary>The bookings of the dates and facilities, in the statuses asked for, of tenants in CTENANT_STATUS (any when none is given).</summary>
        Public Function getReport(poEntity As BFR00200DTO) As List(Of BFR00200Common.BFR00200CommonDTO)
            Return DbHelper.Query(Of BFR00200Common.BFR00200CommonDTO)(REPORT_BOOKINGS & STATUS_FILTER &
                "AND B.CBOOKING_DATE BETWEEN @CFROM_DATE AND @CTO_DATE AND (IFNULL(@CTENANT_STATUS, '') = '' OR T.CTENANT_STATUS = @CTENANT_STATUS) " &
                REPORT_ORDER, poEntity)
        End Function

    End Class

End Namespace
