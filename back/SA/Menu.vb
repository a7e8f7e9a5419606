Imports IXVEVIKBack

Namespace TelerikMenuBackCls

    ''' <summary>A node of the menu tree: a menu, or one of its programs (CPROGRAM_ID set) under it.</summary>
    Public Class MenuDTOnon
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CMENU_ID As String
        Public Property CMENU_NAME As String
        Public Property CPROGRAM_ID As String
        Public Property CPROGRAM_NAME As String
        Public Property CBUTTON_ACCESS As String
    End Class

    Public Class MenuCls

        ''' <summary>Every menu of the company, each with its programs.</summary>
        Public Function getMenu(poParam As MenuDTOnon) As List(Of MenuDTOnon)
            Return DbHelper.Query(Of MenuDTOnon)(
                "SELECT M.CCOMPANY_ID, M.CMENU_ID, M.CMENU_NAME, P.CPROGRAM_ID, P.CPROGRAM_NAME FROM MENU M " &
                "LEFT JOIN MENU_PROGRAM P ON P.CCOMPANY_ID = M.CCOMPANY_ID AND P.CMENU_ID = M.CMENU_ID " &
                "WHERE M.CCOMPANY_ID = @CCOMPANY_ID ORDER BY M.CMENU_ID, P.CPROGRAM_ID", poParam)
        End Function

        ''' <summary>The programs the user may open: those of the menus actively assigned to them, and those of general access.</summary>
        Public Function getMenuAccess(poParam As MenuDTOnon) As List(Of MenuDTOnon)
            Return DbHelper.Query(Of MenuDTOnon)(
                "SELECT P.CCOMPANY_ID, @CUSER_ID AS CUSER_ID, P.CMENU_ID, M.CMENU_NAME, P.CPROGRAM_ID, P.CPROGRAM_NAME, P.CBUTTON_ACCESS " &
                "FROM MENU_PROGRAM P LEFT JOIN MENU M ON M.CCOMPANY_ID = P.CCOMPANY_ID AND M.CMENU_ID = P.CMENU_ID " &
                "WHERE P.CCOMPANY_ID = @CCOMPANY_ID AND (P.LGENERAL_ACCESS = 1 OR EXISTS (SELECT 1 FROM USER_MENU U " &
                "WHERE U.CCOMPANY_ID = P.CCOMPANY_ID AND U.CMENU_ID = P.CMENU_ID AND U.CUSER_ID = @CUSER_ID AND U.LACTIVE = 1)) " &
                "ORDER BY P.CMENU_ID, P.CPROGRAM_ID", poParam)
        End Function

    End Class

End Namespace
