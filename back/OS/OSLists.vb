Namespace IXVEVIKBack

    ''' <summary>The filter of the vendor and ordering programs' lists: the user's properties, a property's vendors (narrowed by
    ''' CFILTER), a vendor's products, orders and setup.</summary>
    Public Class OSVendorFilter
        Public Property CCOMPANY_ID As String
        Public Property CUSER_LOGIN As String
        Public Property CPROPERTY_ID As String
        Public Property CVENDOR_ID As String
        Public Property CFILTER As String
    End Class

    ''' <summary>The pick-lists the vendor and ordering programs (OSI, OSM, OSR) share, as CCODE / CNAME rows.</summary>
    Public Module OSLists

        ''' <summary>The properties of company @CCOMPANY_ID that user @CUSER_LOGIN sees.</summary>
        Public Const PROPERTY_LIST As String =
            "SELECT P.CPROPERTY_ID AS CCODE, P.CPROPERTY_NAME AS CNAME FROM PROPERTY P JOIN USER_PROPERTY U ON U.CCOMPANY_ID = P.CCOMPANY_ID " &
            "AND U.CPROPERTY_ID = P.CPROPERTY_ID WHERE P.CCOMPANY_ID = @CCOMPANY_ID AND U.CUSER_ID = @CUSER_LOGIN ORDER BY P.CPROPERTY_ID"

        ''' <summary>The vendors of @CCOMPANY_ID / @CPROPERTY_ID whose id or name holds the text @CFILTER (all when it is empty).</summary>
        Public Const VENDOR_LIST As String =
            "SELECT CVENDOR_ID AS CCODE, CVENDOR_NAME AS CNAME FROM VENDOR WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID " &
            "AND (CVENDOR_ID || ' ' || IFNULL(CVENDOR_NAME, '')) LIKE '%' || IFNULL(@CFILTER, '') || '%' ORDER BY CVENDOR_ID"

    End Module

End Namespace
