Imports IXVEVIKBack

Namespace OSR00200Common

    ''' <summary>A row of the property or vendor list (CCODE, CNAME) or a month of the report.</summary>
    Public Class OSR00200CommonDTO
        Public Property CCODE As String
        Public Property CNAME As String
        Public Property CPERIOD As String
        Public Property NTOTAL_AMOUNT As Decimal
        Public Property NREVENUE_SHARE_PCT As Decimal
        Public Property NSHARE_AMOUNT As Decimal
    End Class

End Namespace

Namespace OSR00200Back

    ''' <summary>The filter of the lists and of the report; periods are yyyyMM.</summary>
    Public Class OSR00200DTO
        Inherits OSVendorFilter
        Public Property CPERIOD_FROM As String
        Public Property CPERIOD_TO As String
    End Class

    Public Class OSR00200CLS

        Public Function GetCmbProperty(poParam As OSR00200DTO) As List(Of OSR00200Common.OSR00200CommonDTO)
            Return DbHelper.Query(Of OSR00200Common.OSR00200CommonDTO)(OSLists.PROPERTY_LIST, poParam)
        End Function

        Public Function GetCmbVendor(poParam As OSR00200DTO) As List(Of OSR00200Common.OSR00200CommonDTO)
            Return DbHelper.Query(Of OSR00200Common.OSR00200CommonDTO)(OSLists.VENDOR_LIST, poParam)
        End Function

        ''' <summary>
        ''' A month a row, CPERIOD_FROM to CPERIOD_TO: the vendor's closed orders, the share of its setup (OSM00100) and the
        ''' amount that share makes.
        ''' </summary>
        Public Function getRevenueSharingReport(poParam As OSR00200DTO) As List(Of OSR00200Common.OSR00200CommonDTO)
            Return DbHelper.Query(Of OSR00200Common.OSR00200CommonDTO)(
                "SELECT SUBSTR(O.CORDER_DATE, 1, 6) AS CPERIOD, SUM(O.NAMOUNT) AS NTOTAL_AMOUNT, IFNULL(S.NREVENUE_SHARE_PCT, 0) AS NREVENUE_SHARE_PCT, " &
                "ROUND(SUM(O.NAMOUNT) * IFNULL(S.NREVENUE_SHARE_PCT, 0) / 100, 2) AS NSHARE_AMOUNT FROM VENDOR_ORDER O " &
                "LEFT JOIN VENDOR_SETUP S ON S.CCOMPANY_ID = O.CCOMPANY_ID AND S.CPROPERTY_ID = O.CPROPERTY_ID AND S.CVENDOR_ID = O.CVENDOR_ID " &
                "WHERE O.CCOMPANY_ID = @CCOMPANY_ID AND O.CPROPERTY_ID = @CPROPERTY_ID AND O.CVENDOR_ID = @CVENDOR_ID " &
                "AND SUBSTR(O.CORDER_DATE, 1, 6) BETWEEN @CPERIOD_FROM AND @CPERIOD_TO AND O.CTRANSACTION_STATUS = 'CLOSED' " &
                "GROUP BY SUBSTR(O.CORDER_DATE, 1, 6) ORDER BY 1", poParam)
        End Function

    End Class

End Namespace
