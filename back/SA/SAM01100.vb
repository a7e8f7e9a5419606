Imports IXVEVIKBack

Namespace SAM01100Back

    ''' <summary>
    ''' A program of a menu. CBUTTON_ACCESS names the buttons its users may press; LGENERAL_ACCESS opens it to every
    ''' user of the company, whether the menu is assigned to them or not.
    ''' </summary>
    Public Class SAM01100MenuProgramDTO
        ''' <summary>
        ''' CCOMPANY_ID, CMENU_ID and CPROGRAM_ID together form the key that every statement here
        ''' filters on through BY_KEY.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CMENU_ID As String
        Public Property CPROGRAM_ID As String
        Public Property CPROGRAM_NAME As String
        Public Property CBUTTON_ACCESS As String
        Public Property LGENERAL_ACCESS As Boolean
    End Class

    Public Class MenuProgramCls

        ''' <summary>
        ''' Starts with a space so it can be appended straight after a table name or a SET clause.
        ''' </summary>
        Private Const BY_KEY As String = " WHERE CCOMPANY_ID = @CCOMPANY_ID AND CMENU_ID = @CMENU_ID AND CPROGRAM_ID = @CPROGRAM_ID"
        Private Const SELECT_RECORD As String =
            "SELECT CCOMPANY_ID, CMENU_ID, CPROGRAM_ID, CPROGRAM_NAME, CBUTTON_ACCESS, LGENERAL_ACCESS FROM MENU_PROGRAM" & BY_KEY

        Public Function R_GetRecord(poEntity As SAM01100MenuProgramDTO) As SAM01100MenuProgramDTO
            Return DbHelper.GetRecord(Of SAM01100MenuProgramDTO)(SELECT_RECORD, poEntity)
        End Function

        ''' <summary>
        ''' The update writes only CPROGRAM_NAME. CBUTTON_ACCESS and LGENERAL_ACCESS are changed
        ''' here through saveButtonAccess and saveGeneralAccess, so editing the record leaves them
        ''' as stored.
        ''' </summary>
        Public Function R_Save(poEntity As SAM01100MenuProgramDTO, poCRUDMode As eCRUDMode) As SAM01100MenuProgramDTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO MENU_PROGRAM (CCOMPANY_ID, CMENU_ID, CPROGRAM_ID, CPROGRAM_NAME, CBUTTON_ACCESS, LGENERAL_ACCESS) " &
                "VALUES (@CCOMPANY_ID, @CMENU_ID, @CPROGRAM_ID, @CPROGRAM_NAME, @CBUTTON_ACCESS, @LGENERAL_ACCESS)",
                "UPDATE MENU_PROGRAM SET CPROGRAM_NAME = @CPROGRAM_NAME" & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As SAM01100MenuProgramDTO)
            DbHelper.Execute("DELETE FROM MENU_PROGRAM" & BY_KEY, poEntity)
        End Sub

        ''' <summary>
        ''' Each access column has its own update, so saving one never overwrites the other.
        ''' </summary>
        Public Sub saveButtonAccess(poParam As SAM01100MenuProgramDTO)
            UpdateAccess("UPDATE MENU_PROGRAM SET CBUTTON_ACCESS = @CBUTTON_ACCESS" & BY_KEY, poParam)
        End Sub

        Public Sub saveGeneralAccess(poParam As SAM01100MenuProgramDTO)
            UpdateAccess("UPDATE MENU_PROGRAM SET LGENERAL_ACCESS = @LGENERAL_ACCESS" & BY_KEY, poParam)
        End Sub

        ''' <summary>
        ''' Execute's result of 0 is treated as a missing record and raised, so a wrong key does not
        ''' pass silently.
        ''' </summary>
        Private Sub UpdateAccess(pcUpdate As String, poParam As SAM01100MenuProgramDTO)
            If DbHelper.Execute(pcUpdate, poParam) = 0 Then Throw New Exception("Record not found.")
        End Sub

    End Class

End Namespace
