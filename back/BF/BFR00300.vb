Imports IXVEVIKBack

Namespace BFR00300Common

    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A row of the facility report or of the facility list.</summary>
    Public Class BFR00300CommonDTO
        Inherits BFBookingRow
    End Class

End Namespace

Namespace BFR00300Back

    ''' <summary>The report's inputs: a property, the dates CDATES (yyyyMMdd, comma-separated) and facilities.</summary>
    Public Class BFR00300DTO
        Inherits BFReportFilter
        Public Property CDATES As String
    End Class

    Public Class BFR00300CLS

        Public Function GetCmbProperty(poEntity As BFR00300DTO) As List(Of BFR00300Common.ComboBoxDTO)
            Return DbHelper.Query(Of BFR00300Common.ComboBoxDTO)(DbHelper.COMPANY_PROPERTY_LIST, poEntity)
        End Function

        Public Function getFacilityList(poEntity As BFR00300DTO) As List(Of BFR00300Common.BFR00300CommonDTO)
            Return DbHelper.Query(Of BFR00300Common.BFR00300CommonDTO)(REPORT_FACILITY_LIST, poEntity)
        End Function

        ''' <summary>The bookings holding the facilities' venues (all but the cancelled ones) on the dates.</summary>
        Public Function getReport(poEntity As BFR00300DTO) As List(Of BFR00300Common.BFR00300CommonDTO)
            Return DbHelper.Query(Of BFR00300Common.BFR00300CommonDTO)(REPORT_BOOKINGS &
                "AND instr(',' || @CDATES || ',', ',' || B.CBOOKING_DATE || ',') > 0 AND B.CSTATUS <> 'CANCELLED' " & REPORT_ORDER, poEntity)
        End Function

    End Class

End Namespace
