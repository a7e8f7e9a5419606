Imports IXVEVIKBack

Namespace SAM01300Common

    ''' <summary>A lock: user CUSER_ID has held record CRECORD_ID of program CPROGRAM_ID since DLOCK_TIME.</summary>
    Public Class SAM01300DTOnon
        Inherits SAM01300Back.SAM01300DTO
        ''' <summary>
        ''' Adds the holder and time to the key fields inherited from SAM01300DTO; CUSER_NAME comes
        ''' from USERS through the join.
        ''' </summary>
        Public Property CUSER_ID As String
        Public Property CUSER_NAME As String
        Public Property DLOCK_TIME As DateTime
    End Class

End Namespace

Namespace SAM01300Back

    ''' <summary>The key of a lock.</summary>
    Public Class SAM01300DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROGRAM_ID As String
        Public Property CRECORD_ID As String
    End Class

    Public Class SAM01300Cls

        ''' <summary>
        ''' Friend so that SAM01500 can reuse it. It ends with a space and has no WHERE, so each
        ''' caller puts its own WHERE before ORDER_LOCK.
        ''' </summary>
        Friend Const SELECT_LOCK As String =
            "SELECT L.CCOMPANY_ID, L.CPROGRAM_ID, L.CRECORD_ID, L.CUSER_ID, U.CUSER_NAME, L.DLOCK_TIME FROM RECORD_LOCK L " &
            "LEFT JOIN USERS U ON U.CCOMPANY_ID = L.CCOMPANY_ID AND U.CUSER_ID = L.CUSER_ID "
        ''' <summary>
        ''' Within a company, the longest-held lock comes first.
        ''' </summary>
        Friend Const ORDER_LOCK As String = " ORDER BY L.CCOMPANY_ID, L.DLOCK_TIME"

        ''' <summary>Releases the lock.</summary>
        Public Sub R_Delete(poEntity As SAM01300DTO)
            DbHelper.Execute("DELETE FROM RECORD_LOCK WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROGRAM_ID = @CPROGRAM_ID AND CRECORD_ID = @CRECORD_ID", poEntity)
        End Sub

        ''' <summary>
        ''' Passes Nothing as parameters because there is no filter, so it lists the locks of every
        ''' company.
        ''' </summary>
        Public Function getLockingList() As List(Of SAM01300Common.SAM01300DTOnon)
            Return DbHelper.Query(Of SAM01300Common.SAM01300DTOnon)(SELECT_LOCK & ORDER_LOCK, Nothing)
        End Function

    End Class

End Namespace
