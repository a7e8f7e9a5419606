Imports IXVEVIKBack

Namespace SAM01200Back

    ''' <summary>A menu CMENU_ID of company CCOMPANY_ID assigned to user CUSER_ID; LACTIVE off withdraws it.</summary>
    Public Class UserMenuDTO
        ''' <summary>
        ''' CCOMPANY_ID, CUSER_ID and CMENU_ID form the key. CMENU_NAME is filled from MENU by the
        ''' join and is written by neither insert nor update.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CMENU_ID As String
        Public Property CMENU_NAME As String
        ''' <summary>
        ''' Menu.getMenuAccess counts an assignment only while LACTIVE is 1.
        ''' </summary>
        Public Property LACTIVE As Boolean
    End Class

    Public Class UserMenuCls

        ''' <summary>
        ''' The LEFT JOIN keeps an assignment whose menu is missing from MENU; CMENU_NAME then comes
        ''' back null.
        ''' </summary>
        Private Const SELECT_RECORD As String =
            "SELECT U.CCOMPANY_ID, U.CUSER_ID, U.CMENU_ID, M.CMENU_NAME, U.LACTIVE FROM USER_MENU U " &
            "LEFT JOIN MENU M ON M.CCOMPANY_ID = U.CCOMPANY_ID AND M.CMENU_ID = U.CMENU_ID " &
            "WHERE U.CCOMPANY_ID = @CCOMPANY_ID AND U.CUSER_ID = @CUSER_ID AND U.CMENU_ID = @CMENU_ID"

        Public Function R_GetRecord(poEntity As UserMenuDTO) As UserMenuDTO
            Return DbHelper.GetRecord(Of UserMenuDTO)(SELECT_RECORD, poEntity)
        End Function

        ''' <summary>
        ''' The update changes only LACTIVE, because the key columns sit in its WHERE clause. Moving
        ''' an assignment to another menu takes a delete and an insert.
        ''' </summary>
        Public Function R_Save(poEntity As UserMenuDTO, poCRUDMode As eCRUDMode) As UserMenuDTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO USER_MENU (CCOMPANY_ID, CUSER_ID, CMENU_ID, LACTIVE) VALUES (@CCOMPANY_ID, @CUSER_ID, @CMENU_ID, @LACTIVE)",
                "UPDATE USER_MENU SET LACTIVE = @LACTIVE WHERE CCOMPANY_ID = @CCOMPANY_ID AND CUSER_ID = @CUSER_ID AND CMENU_ID = @CMENU_ID")
        End Function

        Public Sub R_Delete(poEntity As UserMenuDTO)
            DbHelper.Execute("DELETE FROM USER_MENU WHERE CCOMPANY_ID = @CCOMPANY_ID AND CUSER_ID = @CUSER_ID AND CMENU_ID = @CMENU_ID", poEntity)
        End Sub

    End Class

End Namespace
