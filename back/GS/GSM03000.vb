Imports IXVEVIKBack

Namespace GSM03000Common

    ''' <summary>
    ''' Receives the CCODE / CNAME aliases of GetCmbMenuList.
    ''' </summary>
    Public Class ComboBoxDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

    ''' <summary>A row of the user list or of a user's approval list.</summary>
    Public Class GSM03000CommonDTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CUSER_NAME As String
        Public Property CMENU_ID As String
        Public Property CMENU_NAME As String
        Public Property LACTIVE As Boolean
    End Class

End Namespace

Namespace GSM03000Back

    ''' <summary>One menu-approval record: the user CUSER_ID approves for menu CMENU_ID of company CCOMPANY_ID.</summary>
    Public Class GSM03000DTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CMENU_ID As String
        Public Property CMENU_NAME As String
        Public Property LACTIVE As Boolean
    End Class

    Public Class GSM03000CLS

        ''' <summary>
        ''' The LEFT JOIN keeps an approval whose menu has no MENU row, with CMENU_NAME then
        ''' Nothing. The trailing space lets BY_KEY or a list filter be appended.
        ''' </summary>
        Private Const SELECT_RECORD As String =
            "SELECT A.CCOMPANY_ID, A.CUSER_ID, A.CMENU_ID, M.CMENU_NAME, A.LACTIVE FROM USER_MENU_APPROVAL A " &
            "LEFT JOIN MENU M ON M.CCOMPANY_ID = A.CCOMPANY_ID AND M.CMENU_ID = A.CMENU_ID "
        ''' <summary>
        ''' Columns carry the A. prefix because MENU in the join also has CCOMPANY_ID and CMENU_ID.
        ''' Unqualified names would be ambiguous to SQLite.
        ''' </summary>
        Private Const BY_KEY As String = "WHERE A.CCOMPANY_ID = @CCOMPANY_ID AND A.CUSER_ID = @CUSER_ID AND A.CMENU_ID = @CMENU_ID"

        Public Function R_GetRecord(poEntity As GSM03000DTO) As GSM03000DTO
            Return DbHelper.GetRecord(Of GSM03000DTO)(SELECT_RECORD & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As GSM03000DTO, poCRUDMode As eCRUDMode) As GSM03000DTO
            ' The insert and update touch USER_MENU_APPROVAL alone, so they use unqualified
            ' columns. CMENU_NAME is never written, and after the save it comes back from MENU
            ' through SELECT_RECORD's join. An EditMode save changes only LACTIVE.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD & BY_KEY,
                "INSERT INTO USER_MENU_APPROVAL (CCOMPANY_ID, CUSER_ID, CMENU_ID, LACTIVE) VALUES (@CCOMPANY_ID, @CUSER_ID, @CMENU_ID, @LACTIVE)",
                "UPDATE USER_MENU_APPROVAL SET LACTIVE = @LACTIVE WHERE CCOMPANY_ID = @CCOMPANY_ID AND CUSER_ID = @CUSER_ID AND CMENU_ID = @CMENU_ID")
        End Function

        Public Sub R_Delete(poEntity As GSM03000DTO)
            ' The affected-row count is dropped, so deleting a missing approval ends without an
            ' error.
            DbHelper.Execute("DELETE FROM USER_MENU_APPROVAL WHERE CCOMPANY_ID = @CCOMPANY_ID AND CUSER_ID = @CUSER_ID AND CMENU_ID = @CMENU_ID", poEntity)
        End Sub

        ''' <summary>The company's menus the user has no approval entry for yet.</summary>
        Public Function GetCmbMenuList(poEntity As GSM03000DTO) As List(Of GSM03000Common.ComboBoxDTO)
            ' The subquery excludes every menu the user already has an entry for, active or not.
            ' @CCOMPANY_ID appears twice but is bound once from the same property.
            Return DbHelper.Query(Of GSM03000Common.ComboBoxDTO)(
                "SELECT CMENU_ID AS CCODE, CMENU_NAME AS CNAME FROM MENU WHERE CCOMPANY_ID = @CCOMPANY_ID AND CMENU_ID NOT IN " &
                "(SELECT CMENU_ID FROM USER_MENU_APPROVAL WHERE CCOMPANY_ID = @CCOMPANY_ID AND CUSER_ID = @CUSER_ID) ORDER BY CMENU_ID", poEntity)
        End Function

        ''' <summary>
        ''' Only the user columns are selected, so CMENU_ID and CMENU_NAME stay Nothing and LACTIVE
        ''' stays False.
        ''' </summary>
        Public Function getUserList(poEntity As GSM03000DTO) As List(Of GSM03000Common.GSM03000CommonDTO)
            Return DbHelper.Query(Of GSM03000Common.GSM03000CommonDTO)(
                "SELECT CCOMPANY_ID, CUSER_ID, CUSER_NAME FROM USERS WHERE CCOMPANY_ID = @CCOMPANY_ID ORDER BY CUSER_ID", poEntity)
        End Function

        Public Function getUserMenuApprovalList(poEntity As GSM03000DTO) As List(Of GSM03000Common.GSM03000CommonDTO)
            ' Reuses SELECT_RECORD filtered to one user, with menus in id order. CUSER_NAME is not
            ' selected and stays Nothing.
            Return DbHelper.Query(Of GSM03000Common.GSM03000CommonDTO)(
                SELECT_RECORD & "WHERE A.CCOMPANY_ID = @CCOMPANY_ID AND A.CUSER_ID = @CUSER_ID ORDER BY A.CMENU_ID", poEntity)
        End Function

    End Class

End Namespace
