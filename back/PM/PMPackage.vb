Namespace IXVEVIKBack

    ''' <summary>The filter the package inquiries (PMI00100, PMI00200) share; as the answer of GetImageFromStorage, one stored image.</summary>
    Public Class PMPackageFilter
        Public Property CCOMPANY_ID As String
        Public Property CUSER_LOGIN As String
        Public Property CPROPERTY_ID As String
        Public Property CFROM_TOWER As String
        Public Property CTO_TOWER As String
        Public Property CFROM_DATE As String
        Public Property CTO_DATE As String
        Public Property CTRX_STATUS_CODE As String
        Public Property LUSE_DATE As Boolean
        ''' <summary>PICKUP: the date range is on the pick-up date; otherwise on the receive date.</summary>
        Public Property CDATE_OPTION As String
        Public Property CSTORAGE_ID As String
        Public Property OIMAGE As Byte()
    End Class

    ''' <summary>A row of the package inquiries: a property (pick-list), a package (header) or one of its items (detail).</summary>
    Public Class PMPackageRow
        Public Property CPROPERTY_ID As String
        Public Property CPROPERTY_NAME As String
        Public Property CREFERENCE_NO As String
        Public Property CBUILDING_ID As String
        Public Property CBUILDING_NAME As String
        Public Property CFLOOR_ID As String
        Public Property CUNIT_ID As String
        Public Property CLOBBY_ID As String
        Public Property CCATEGORY_ID As String
        Public Property CPOSITION_ID As String
        Public Property CRECIPIENT_NAME As String
        Public Property CRECEIVE_DATE As String
        Public Property CPICKUP_DATE As String
        Public Property CTRX_STATUS_CODE As String
        Public Property NITEM_COUNT As Integer
        Public Property NITEM_NO As Integer
        Public Property CDESCRIPTION As String
        Public Property CSTORAGE_ID As String
    End Class

    ''' <summary>The SQL the package programs (PMI00100, PMI00200, PMR00100) share; dates are yyyyMMdd text.</summary>
    Public Module PMPackage

        ''' <summary>The properties of company @CCOMPANY_ID that user @CUSER_LOGIN sees.</summary>
        Public Const PROPERTY_LIST As String =
            "SELECT P.CPROPERTY_ID, P.CPROPERTY_NAME FROM PROPERTY P JOIN USER_PROPERTY U ON U.CCOMPANY_ID = P.CCOMPANY_ID " &
            "AND U.CPROPERTY_ID = P.CPROPERTY_ID WHERE P.CCOMPANY_ID = @CCOMPANY_ID AND U.CUSER_ID = @CUSER_LOGIN ORDER BY P.CPROPERTY_ID"

        Public Const TOWER_LIST As String =
            "SELECT CBUILDING_ID AS CCODE, CBUILDING_NAME AS CNAME FROM BUILDING WHERE CPROPERTY_ID = @CPROPERTY_ID ORDER BY CBUILDING_ID"

        ''' <summary>The packages with their tower and unit, filtered by company, property, tower range, date and status.</summary>
        Public Const PACKAGES As String =
            "SELECT P.CPROPERTY_ID, P.CREFERENCE_NO, P.CBUILDING_ID, B.CBUILDING_NAME, P.CFLOOR_ID, P.CUNIT_ID, P.CLOBBY_ID, P.CCATEGORY_ID, " &
            "P.CPOSITION_ID, P.CRECIPIENT_NAME, P.CRECEIVE_DATE, P.CPICKUP_DATE, P.CTRX_STATUS_CODE, P.CSTORAGE_ID, " &
            "(SELECT COUNT(*) FROM PACKAGE_ITEM I WHERE I.CCOMPANY_ID = P.CCOMPANY_ID AND I.CPROPERTY_ID = P.CPROPERTY_ID " &
            "AND I.CREFERENCE_NO = P.CREFERENCE_NO) AS NITEM_COUNT FROM PACKAGE P " &
            "LEFT JOIN BUILDING B ON B.CCOMPANY_ID = P.CCOMPANY_ID AND B.CPROPERTY_ID = P.CPROPERTY_ID AND B.CBUILDING_ID = P.CBUILDING_ID " &
            "LEFT JOIN UNIT U ON U.CCOMPANY_ID = P.CCOMPANY_ID AND U.CPROPERTY_ID = P.CPROPERTY_ID AND U.CBUILDING_ID = P.CBUILDING_ID " &
            "AND U.CFLOOR_ID = P.CFLOOR_ID AND U.CUNIT_ID = P.CUNIT_ID " &
            "WHERE P.CCOMPANY_ID = @CCOMPANY_ID AND P.CPROPERTY_ID = @CPROPERTY_ID " &
            "AND (@LUSE_DATE = 0 OR CASE WHEN @CDATE_OPTION = 'PICKUP' THEN P.CPICKUP_DATE ELSE P.CRECEIVE_DATE END BETWEEN @CFROM_DATE AND @CTO_DATE) " &
            "AND (IFNULL(@CTRX_STATUS_CODE, '') = '' OR P.CTRX_STATUS_CODE = @CTRX_STATUS_CODE)"

        Public Const ITEMS As String =
            "SELECT CPROPERTY_ID, CREFERENCE_NO, NITEM_NO, CDESCRIPTION, CSTORAGE_ID FROM PACKAGE_ITEM WHERE CREFERENCE_NO = @CREFERENCE_NO ORDER BY NITEM_NO"

        Public Const IMAGE As String = "SELECT CSTORAGE_ID, OIMAGE FROM IMAGE_STORAGE WHERE CSTORAGE_ID = @CSTORAGE_ID"

        ''' <summary>The condition pcColumn between @CFROM_name and @CTO_name; an empty bound is open.</summary>
        Public Function InRange(pcColumn As String, pcName As String) As String
            Return $" AND (IFNULL(@CFROM_{pcName}, '') = '' OR {pcColumn} >= @CFROM_{pcName}) AND (IFNULL(@CTO_{pcName}, '') = '' OR {pcColumn} <= @CTO_{pcName})"
        End Function

    End Module

End Namespace
