Imports IXVEVIKBack

Namespace OSM00100Back

    ''' <summary>User CUSER_ID (of USERS) works for vendor CVENDOR_ID in role CROLE_ID; CLANG_ID is the role list's language.</summary>
    Public Class OSM00103DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CVENDOR_ID As String
        ''' <summary>
        ''' Together with the three vendor key columns, CUSER_ID keys a VENDOR_USER row.
        ''' </summary>
        Public Property CUSER_ID As String
        ''' <summary>
        ''' Comes only from the LEFT JOIN on USERS. It is never saved, and it is null when the user
        ''' has no USERS row.
        ''' </summary>
        Public Property CUSER_NAME As String
        Public Property CROLE_ID As String
        ''' <summary>
        ''' Read only by GetCmbUserRoleList; no statement of this class selects or writes it.
        ''' </summary>
        Public Property CLANG_ID As String
    End Class

    Public Class OSM00103CLS

        ''' <summary>
        ''' The V alias is the one BY_VENDOR names, and the trailing space lets BY_VENDOR be
        ''' appended.
        ''' </summary>
        Private Const SELECT_RECORD As String =
            "SELECT V.CCOMPANY_ID, V.CPROPERTY_ID, V.CVENDOR_ID, V.CUSER_ID, U.CUSER_NAME, V.CROLE_ID FROM VENDOR_USER V " &
            "LEFT JOIN USERS U ON U.CCOMPANY_ID = V.CCOMPANY_ID AND U.CUSER_ID = V.CUSER_ID "
        ''' <summary>
        ''' Matches all users of one vendor. R_GetRecord and R_Save add the CUSER_ID condition to
        ''' narrow it to one row.
        ''' </summary>
        Private Const BY_VENDOR As String = "WHERE V.CCOMPANY_ID = @CCOMPANY_ID AND V.CPROPERTY_ID = @CPROPERTY_ID AND V.CVENDOR_ID = @CVENDOR_ID"

        Public Function R_GetRecord(poEntity As OSM00103DTO) As OSM00103DTO
            Return DbHelper.GetRecord(Of OSM00103DTO)(SELECT_RECORD & BY_VENDOR & " AND V.CUSER_ID = @CUSER_ID", poEntity)
        End Function

        ''' <summary>
        ''' The update strips the V prefix with Replace, because VENDOR_USER is updated without an
        ''' alias, and it changes CROLE_ID only.
        ''' </summary>
        Public Function R_Save(poEntity As OSM00103DTO, poCRUDMode As eCRUDMode) As OSM00103DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD & BY_VENDOR & " AND V.CUSER_ID = @CUSER_ID",
                "INSERT INTO VENDOR_USER (CCOMPANY_ID, CPROPERTY_ID, CVENDOR_ID, CUSER_ID, CROLE_ID) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CVENDOR_ID, @CUSER_ID, @CROLE_ID)",
                "UPDATE VENDOR_USER SET CROLE_ID = @CROLE_ID " & BY_VENDOR.Replace("V.", "") & " AND CUSER_ID = @CUSER_ID")
        End Function

        ''' <summary>
        ''' Uses the same join as SELECT_RECORD, with the columns renamed to CCODE and CNAME for the
        ''' list; rows are ordered by user id.
        ''' </summary>
        Public Function GetVendorUserList(poParam As OSM00103DTO) As List(Of OSM00100Common.OSM00100CommonDTO)
            Return DbHelper.Query(Of OSM00100Common.OSM00100CommonDTO)(
                "SELECT V.CUSER_ID AS CCODE, U.CUSER_NAME AS CNAME FROM VENDOR_USER V LEFT JOIN USERS U ON U.CCOMPANY_ID = V.CCOMPANY_ID " &
                "AND U.CUSER_ID = V.CUSER_ID " & BY_VENDOR & " ORDER BY V.CUSER_ID", poParam)
        End Function

        ''' <summary>The vendor-user roles (code class VENDOR_USER_ROLE) in language CLANG_ID.</summary>
        Public Function GetCmbUserRoleList(poParam As OSM00103DTO) As List(Of OSM00100Common.ComboBoxDTO)
            ' Only CLANG_ID is taken from poParam; the vendor key fields play no part in the role
            ' list.
            Return DbHelper.CodeList(Of OSM00100Common.ComboBoxDTO)("VENDOR_USER_ROLE", poParam.CLANG_ID)
        End Function

    End Class

End Namespace
