Imports IXVEVIKBack

Namespace SAM02600Common

    ''' <summary>A system parameter.</summary>
    Public Class SAM02600DTOnon
        ''' <summary>
        ''' CPARAMETER_ID alone is the key that BY_KEY filters on.
        ''' </summary>
        Public Property CPARAMETER_ID As String
        Public Property CPARAMETER_NAME As String
        Public Property CVALUE As String
    End Class

End Namespace

Namespace SAM02600Back

    ''' <summary>
    ''' Adds nothing to SAM02600DTOnon. The record methods take this type, while GetData returns the
    ''' base type.
    ''' </summary>
    Public Class SAM02600DTO
        Inherits SAM02600Common.SAM02600DTOnon
    End Class

    Public Class SAM02600Cls

        Private Const SELECT_ALL As String = "SELECT CPARAMETER_ID, CPARAMETER_NAME, CVALUE FROM SYSTEM_PARAMETER"
        ''' <summary>
        ''' Starts with a space so it can be appended straight after the table name or the SET list.
        ''' </summary>
        Private Const BY_KEY As String = " WHERE CPARAMETER_ID = @CPARAMETER_ID"

        Public Function R_GetRecord(poEntity As SAM02600DTO) As SAM02600DTO
            Return DbHelper.GetRecord(Of SAM02600DTO)(SELECT_ALL & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As SAM02600DTO, poCRUDMode As eCRUDMode) As SAM02600DTO
            ' The update rewrites the name and value but not the id, so changing an id takes a
            ' delete and an insert.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_ALL & BY_KEY,
                "INSERT INTO SYSTEM_PARAMETER (CPARAMETER_ID, CPARAMETER_NAME, CVALUE) VALUES (@CPARAMETER_ID, @CPARAMETER_NAME, @CVALUE)",
                "UPDATE SYSTEM_PARAMETER SET CPARAMETER_NAME = @CPARAMETER_NAME, CVALUE = @CVALUE" & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As SAM02600DTO)
            DbHelper.Execute("DELETE FROM SYSTEM_PARAMETER" & BY_KEY, poEntity)
        End Sub

        ''' <summary>
        ''' Returns every parameter, ordered by id, with no filter.
        ''' </summary>
        Public Function GetData() As List(Of SAM02600Common.SAM02600DTOnon)
            Return DbHelper.Query(Of SAM02600Common.SAM02600DTOnon)(SELECT_ALL & " ORDER BY CPARAMETER_ID", Nothing)
        End Function

    End Class

End Namespace
