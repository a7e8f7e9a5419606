Imports IXVEVIKBack

Namespace SAM02700Common

    ''' <summary>A language (the CLANG_ID of the code lists).</summary>
    Public Class SAM02700DTOnon
        Public Property CLANG_ID As String
        Public Property CLANG_NAME As String
    End Class

End Namespace

Namespace SAM02700Back

    ''' <summary>
    ''' Adds no members, so it carries exactly the CLANG_ID and CLANG_NAME of the common class.
    ''' </summary>
    Public Class SAM02700DTO
        Inherits SAM02700Common.SAM02700DTOnon
    End Class

    Public Class SAM02700Cls

        Private Const SELECT_ALL As String = "SELECT CLANG_ID, CLANG_NAME FROM LANGUAGE"
        ''' <summary>
        ''' Starts with a space so it can be appended straight after the table name or SET clause
        ''' without the words running together.
        ''' </summary>
        Private Const BY_KEY As String = " WHERE CLANG_ID = @CLANG_ID"

        Public Function R_GetRecord(poEntity As SAM02700DTO) As SAM02700DTO
            Return DbHelper.GetRecord(Of SAM02700DTO)(SELECT_ALL & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As SAM02700DTO, poCRUDMode As eCRUDMode) As SAM02700DTO
            ' The UPDATE text sets only CLANG_NAME, so a save never rewrites the CLANG_ID key
            ' itself.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_ALL & BY_KEY,
                "INSERT INTO LANGUAGE (CLANG_ID, CLANG_NAME) VALUES (@CLANG_ID, @CLANG_NAME)",
                "UPDATE LANGUAGE SET CLANG_NAME = @CLANG_NAME" & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As SAM02700DTO)
            ' Only CLANG_ID on poEntity matters here; CLANG_NAME plays no part in the delete.
            DbHelper.Execute("DELETE FROM LANGUAGE" & BY_KEY, poEntity)
        End Sub

        Public Function GetData() As List(Of SAM02700Common.SAM02700DTOnon)
            ' Nothing is passed because the query has no parameters, and the rows come back
            ' ordered by CLANG_ID as the common type.
            Return DbHelper.Query(Of SAM02700Common.SAM02700DTOnon)(SELECT_ALL & " ORDER BY CLANG_ID", Nothing)
        End Function

    End Class

End Namespace
