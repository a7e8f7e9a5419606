Imports IXVEVIKBack

Namespace BFR00100Common

    ''' <summary>A row of the monthly booking report, of the property list (CPROPERTY_ID, CPROPERTY_NAME) or of the facility list.</summary>
    Public Class BFR00100CommonDTO
        Inherits BFBookingRow
        Public Property CPROPERTY_NAME As String
    End Class

End Namespace

Namespace BFR00100Back

    ''' <summary>The report's inputs: a property, a month (CYEAR, CMONTH), its facilities and statuses; the facility list's culture.</summary>
    Public Class BFR00100DTO
        Inherits BFReportFilter
        Public Property CCULTURE_ID As String
    End Class

    Public Class BFR00100CLS

        Public Function getProperty(poEntity As BFR00100DTO) As List(Of BFR00100Common.BFR00100CommonDTO)
            Return DbHelper.Query(Of BFR00100Common.BFR00100CommonDTO)(
                "SELECT CCODE AS CPROPERTY_ID, CNAME AS CPROPERTY_NAME FROM (" & DbHelper.COMPANY_PROPERTY_LIST & ")", poEntity)
        End Function

        Public Function getFacilityList(poEntity As BFR00100DTO) As List(Of BFR00100Common.BFR00100CommonDTO)
            Return DbHelper.Query(Of BFR00100Common.BFR00100CommonDTO)(FACILITY_LIST, poEntity)
        End Function

        ''' <summary>The month's bookings of the facilities, in the statuses asked for.</summary>
        Public Function printProcess(poEntity As BFR00100DTO) As List(Of BFR00100Common.BFR00100CommonDTO)
            Return DbHelper.Query(Of BFR00100Common.BFR00100CommonDTO)(REPORT_BOOKINGS & STATUS_FILTER &
                "AND substr(B.CBOOKING_DATE, 1, 6) = printf('%04d%02d', CAST(@CYEAR AS INTEGER), CAST(@CMONTH AS INTEGER)) " & REPORT_ORDER, poEntity)
        End Function

    End Class

End Namespace
