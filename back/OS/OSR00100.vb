Imports IXVEVIKBack

Namespace OSR00100Common

    ''' <summary>A row of the property or vendor list (CCODE, CNAME) or an order of the report.</summary>
    Public Class OSR00100CommonDTO
        ''' <summary>
        ''' The property and vendor lists set only CCODE and CNAME; the order report sets only the
        ''' other fields.
        ''' </summary>
        Public Property CCODE As String
        Public Property CNAME As String
        Public Property CORDER_NO As String
        Public Property CORDER_DATE As String
        Public Property CVENDOR_ID As String
        Public Property CVENDOR_NAME As String
        Public Property CTRANSACTION_STATUS As String
        Public Property NAMOUNT As Decimal
    End Class

End Namespace

Namespace OSR00100Back

    ''' <summary>The filter of the lists and of the report; periods are yyyyMM.</summary>
    Public Class OSR00100DTO
        Inherits OSVendorFilter
        ''' <summary>
        ''' Compared with the first six characters of CORDER_DATE. BETWEEN includes both ends, and a
        ''' CPERIOD_FROM later than CPERIOD_TO returns no rows.
        ''' </summary>
        Public Property CPERIOD_FROM As String
        Public Property CPERIOD_TO As String
        ''' <summary>
        ''' Matched by equality, so a call covers one status; under SQL comparison rules a null
        ''' status matches no order.
        ''' </summary>
        Public Property CTRANSACTION_STATUS As String
    End Class

    Public Class OSR00100CLS

        Public Function GetCmbProperty(poParam As OSR00100DTO) As List(Of OSR00100Common.OSR00100CommonDTO)
            Return DbHelper.Query(Of OSR00100Common.OSR00100CommonDTO)(OSLists.PROPERTY_LIST, poParam)
        End Function

        Public Function GetCmbVendor(poParam As OSR00100DTO) As List(Of OSR00100Common.OSR00100CommonDTO)
            Return DbHelper.Query(Of OSR00100Common.OSR00100CommonDTO)(OSLists.VENDOR_LIST, poParam)
        End Function

        ''' <summary>The vendor's orders of the months CPERIOD_FROM to CPERIOD_TO in status CTRANSACTION_STATUS.</summary>
        Public Function getOrderingTransactionReport(poParam As OSR00100DTO) As List(Of OSR00100Common.OSR00100CommonDTO)
            ' SUBSTR cuts the order date to its first six characters, the yyyyMM month. That
            ' compares correctly as text with the periods, because both are fixed-width and
            ' year-first. The LEFT JOIN keeps orders whose VENDOR row is gone, with a null name.
            Return DbHelper.Query(Of OSR00100Common.OSR00100CommonDTO)(
                "SELECT O.CORDER_NO, O.CORDER_DATE, O.CVENDOR_ID, V.CVENDOR_NAME, O.CTRANSACTION_STATUS, O.NAMOUNT FROM VENDOR_ORDER O " &
                "LEFT JOIN VENDOR V ON V.CCOMPANY_ID = O.CCOMPANY_ID AND V.CPROPERTY_ID = O.CPROPERTY_ID AND V.CVENDOR_ID = O.CVENDOR_ID " &
                "WHERE O.CCOMPANY_ID = @CCOMPANY_ID AND O.CPROPERTY_ID = @CPROPERTY_ID AND O.CVENDOR_ID = @CVENDOR_ID " &
                "AND SUBSTR(O.CORDER_DATE, 1, 6) BETWEEN @CPERIOD_FROM AND @CPERIOD_TO AND O.CTRANSACTION_STATUS = @CTRANSACTION_STATUS " &
                "ORDER BY O.CORDER_DATE, O.CORDER_NO", poParam)
        End Function

    End Class

End Namespace
