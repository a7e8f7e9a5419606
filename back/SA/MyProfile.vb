Imports IXVEVIKBack

Namespace MyProfileBack

    ''' <summary>A user's own profile, with their picture.</summary>
    Public Class MyProfileDTO
        Public Property CUSER_ID As String
        Public Property CUSER_NAME As String
        Public Property CEMAIL As String
        Public Property OIMAGE As Byte()
    End Class

    ''' <summary>A user's picture.</summary>
    Public Class SliceDTO
        Public Property OIMAGE As Byte()
    End Class

    Public Class MyProfileCls

        ''' <summary>
        ''' R_GetRecord and R_Save both use this query. It keys on CUSER_ID alone, with no company
        ''' column.
        ''' </summary>
        Private Const SELECT_RECORD As String = "SELECT CUSER_ID, CUSER_NAME, CEMAIL, OIMAGE FROM USER_PROFILE WHERE CUSER_ID = @CUSER_ID"

        Public Function R_GetRecord(poEntity As MyProfileDTO) As MyProfileDTO
            Return DbHelper.GetRecord(Of MyProfileDTO)(SELECT_RECORD, poEntity)
        End Function

        ''' <summary>
        ''' The update rewrites name, email and picture together, so the entity must carry the
        ''' current OIMAGE or the stored picture is replaced.
        ''' </summary>
        Public Function R_Save(poEntity As MyProfileDTO, poCRUDMode As eCRUDMode) As MyProfileDTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO USER_PROFILE (CUSER_ID, CUSER_NAME, CEMAIL, OIMAGE) VALUES (@CUSER_ID, @CUSER_NAME, @CEMAIL, @OIMAGE)",
                "UPDATE USER_PROFILE SET CUSER_NAME = @CUSER_NAME, CEMAIL = @CEMAIL, OIMAGE = @OIMAGE WHERE CUSER_ID = @CUSER_ID")
        End Function

        Public Sub R_Delete(poEntity As MyProfileDTO)
            DbHelper.Execute("DELETE FROM USER_PROFILE WHERE CUSER_ID = @CUSER_ID", poEntity)
        End Sub

        ''' <summary>
        ''' Reads only the picture column into SliceDTO, so a caller that needs just the image does
        ''' not load the name and email.
        ''' </summary>
        Public Function GetImage(pcUserId As String) As SliceDTO
            Return DbHelper.GetRecord(Of SliceDTO)("SELECT OIMAGE FROM USER_PROFILE WHERE CUSER_ID = @CUSER_ID", New With {.CUSER_ID = pcUserId})
        End Function

    End Class

End Namespace
