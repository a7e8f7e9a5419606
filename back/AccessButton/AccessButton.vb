Imports IXVEVIKBack

Namespace AccessButtonBack

    ''' <summary>A program of a menu and the buttons its users may press (CBUTTON_ACCESS, as SAM01100 stores it).</summary>
    Public Class ProgramDTO
        Public Property CCOMPANY_ID As String
        Public Property CMENU_ID As String
        Public Property CPROGRAM_ID As String
        Public Property CPROGRAM_NAME As String
        Public Property CBUTTON_ACCESS As String
    End Class

    Public Class AccessButtonCls

        Public Function getProgramList() As List(Of ProgramDTO)
            Return DbHelper.Query(Of ProgramDTO)(
                "SELECT CCOMPANY_ID, CMENU_ID, CPROGRAM_ID, CPROGRAM_NAME, CBUTTON_ACCESS FROM MENU_PROGRAM ORDER BY CCOMPANY_ID, CMENU_ID, CPROGRAM_ID", New Object)
        End Function

    End Class

End Namespace
