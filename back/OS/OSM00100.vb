Imports IXVEVIKBack

Namespace OSM00100Common

    ''' <summary>A row of the property, vendor, vendor-user or day-off list.</summary>
    Public Class OSM00100CommonDTO
        ''' <summary>
        ''' CCODE holds a property id, a vendor id, a user id or, in the day-off list, the yyyyMMdd
        ''' date. CNAME holds the matching name, or the day off's description.
        ''' </summary>
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>
    ''' Same shape as OSM00100CommonDTO; GetCmbUserRoleList in OSM00103 fills it from the
    ''' VENDOR_USER_ROLE code list.
    ''' </summary>
    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

End Namespace

Namespace OSM00100Back

    ''' <summary>The setup of vendor CVENDOR_ID at a property: the share of its revenue the property takes; also the lists' filter.</summary>
    Public Class OSM00100DTO
        Inherits OSVendorFilter
        ''' <summary>
        ''' Filled only on reads, through the LEFT JOIN on VENDOR. The insert and update never write
        ''' it, and it is null when no VENDOR row matches.
        ''' </summary>
        Public Property CVENDOR_NAME As String
        ''' <summary>
        ''' A percentage that OSR00200 divides by 100 when it applies it: a share of 12.5 on closed
        ''' orders totalling 2000 gives 2000 × 12.5 / 100 = 250.00.
        ''' </summary>
        Public Property NREVENUE_SHARE_PCT As Decimal
    End Class

    Public Class OSM00100CLS

        ''' <summary>
        ''' The S alias is needed because BY_KEY names S columns, and the trailing space lets BY_KEY
        ''' be appended directly.
        ''' </summary>
        Private Const SELECT_RECORD As String =
            "SELECT S.CCOMPANY_ID, S.CPROPERTY_ID, S.CVENDOR_ID, V.CVENDOR_NAME, S.NREVENUE_SHARE_PCT FROM VENDOR_SETUP S " &
            "LEFT JOIN VENDOR V ON V.CCOMPANY_ID = S.CCOMPANY_ID AND V.CPROPERTY_ID = S.CPROPERTY_ID AND V.CVENDOR_ID = S.CVENDOR_ID "
        ''' <summary>
        ''' Carries the S alias for the SELECT. The update and delete strip it with Replace, turning
        ''' S.CVENDOR_ID into CVENDOR_ID, because they address VENDOR_SETUP without an alias.
        ''' </summary>
        Private Const BY_KEY As String = "WHERE S.CCOMPANY_ID = @CCOMPANY_ID AND S.CPROPERTY_ID = @CPROPERTY_ID AND S.CVENDOR_ID = @CVENDOR_ID"

        Public Function R_GetRecord(poEntity As OSM00100DTO) As OSM00100DTO
            Return DbHelper.GetRecord(Of OSM00100DTO)(SELECT_RECORD & BY_KEY, poEntity)
        End Function

        ''' <summary>
        ''' The update changes only NREVENUE_SHARE_PCT; another vendor or property means a new setup
        ''' row.
        ''' </summary>
        Public Function R_Save(poEntity As OSM00100DTO, poCRUDMode As eCRUDMode) As OSM00100DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD & BY_KEY,
                "INSERT INTO VENDOR_SETUP (CCOMPANY_ID, CPROPERTY_ID, CVENDOR_ID, NREVENUE_SHARE_PCT) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CVENDOR_ID, @NREVENUE_SHARE_PCT)",
                "UPDATE VENDOR_SETUP SET NREVENUE_SHARE_PCT = @NREVENUE_SHARE_PCT " & BY_KEY.Replace("S.", ""))
        End Function

        ''' <summary>
        ''' Removes the setup row alone; the VENDOR row and the vendor's days off in VENDOR_DAY_OFF
        ''' stay.
        ''' </summary>
        Public Sub R_Delete(poEntity As OSM00100DTO)
            DbHelper.Execute("DELETE FROM VENDOR_SETUP " & BY_KEY.Replace("S.", ""), poEntity)
        End Sub

        Public Function GetCmbProperty(poParam As OSM00100DTO) As List(Of OSM00100Common.OSM00100CommonDTO)
            Return DbHelper.Query(Of OSM00100Common.OSM00100CommonDTO)(OSLists.PROPERTY_LIST, poParam)
        End Function

        Public Function GetVendorList(poParam As OSM00100DTO) As List(Of OSM00100Common.OSM00100CommonDTO)
            Return DbHelper.Query(Of OSM00100Common.OSM00100CommonDTO)(OSLists.VENDOR_LIST, poParam)
        End Function

    End Class

    ''' <summary>A day (CDAY_OFF_DATE, yyyyMMdd) on which vendor CVENDOR_ID does not serve, besides its usual days off.</summary>
    Public Class OSM00100DayOffDTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CVENDOR_ID As String
        ''' <summary>
        ''' Part of the key. It is fixed-width yyyyMMdd text, so ordering it as a string gives date
        ''' order.
        ''' </summary>
        Public Property CDAY_OFF_DATE As String
        Public Property CDESCRIPTION As String
    End Class

    Public Class OSM00100DayOffCLS

        ''' <summary>
        ''' This clause has no alias, so the select, update and delete all use it unchanged.
        ''' </summary>
        Private Const BY_KEY As String =
            "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CVENDOR_ID = @CVENDOR_ID AND CDAY_OFF_DATE = @CDAY_OFF_DATE"
        Private Const SELECT_RECORD As String = "SELECT CCOMPANY_ID, CPROPERTY_ID, CVENDOR_ID, CDAY_OFF_DATE, CDESCRIPTION FROM VENDOR_DAY_OFF " & BY_KEY

        Public Function R_GetRecord(poEntity As OSM00100DayOffDTO) As OSM00100DayOffDTO
            Return DbHelper.GetRecord(Of OSM00100DayOffDTO)(SELECT_RECORD, poEntity)
        End Function

        ''' <summary>
        ''' The update changes CDESCRIPTION only. Moving a day off to another date takes R_Delete of
        ''' the old date and an insert of the new one.
        ''' </summary>
        Public Function R_Save(poEntity As OSM00100DayOffDTO, poCRUDMode As eCRUDMode) As OSM00100DayOffDTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO VENDOR_DAY_OFF (CCOMPANY_ID, CPROPERTY_ID, CVENDOR_ID, CDAY_OFF_DATE, CDESCRIPTION) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CVENDOR_ID, @CDAY_OFF_DATE, @CDESCRIPTION)",
                "UPDATE VENDOR_DAY_OFF SET CDESCRIPTION = @CDESCRIPTION " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As OSM00100DayOffDTO)
            DbHelper.Execute("DELETE FROM VENDOR_DAY_OFF " & BY_KEY, poEntity)
        End Sub

        ''' <summary>
        ''' CCOMPANY_ID, CPROPERTY_ID and CVENDOR_ID come from poParam and CDAY_OFF_DATE is ignored,
        ''' so every day off of the vendor comes back, earliest first.
        ''' </summary>
        Public Function GetCustomDayOffList(poParam As OSM00100DayOffDTO) As List(Of OSM00100Common.OSM00100CommonDTO)
            Return DbHelper.Query(Of OSM00100Common.OSM00100CommonDTO)(
                "SELECT CDAY_OFF_DATE AS CCODE, CDESCRIPTION AS CNAME FROM VENDOR_DAY_OFF WHERE CCOMPANY_ID = @CCOMPANY_ID " &
                "AND CPROPERTY_ID = @CPROPERTY_ID AND CVENDOR_ID = @CVENDOR_ID ORDER BY CDAY_OFF_DATE", poParam)
        End Function

    End Class

End Namespace
