Imports IXVEVIKBack
Imports SAM01300Back

Namespace SAM01500Common

    ''' <summary>A lock of one company, as listed by SAM01300.</summary>
    Public Class SAM01500DTOnon
        Inherits SAM01300Common.SAM01300DTOnon
    End Class

End Namespace

Namespace SAM01500Back

    Public Class SAM01500DTO
        Inherits SAM01300DTO
    End Class

    ''' <summary>The record locks of one company: SAM01300's list, filtered.</summary>
    Public Class SAM01500Cls

        Public Sub R_Delete(poEntity As SAM01500DTO)
            Call New SAM01300Cls().R_Delete(poEntity)
        End Sub

        Public Function getLockingList(pcCompId As String) As List(Of SAM01500Common.SAM01500DTOnon)
            Return DbHelper.Query(Of SAM01500Common.SAM01500DTOnon)(SAM01300Cls.SELECT_LOCK & "WHERE L.CCOMPANY_ID = @CCOMPANY_ID" & SAM01300Cls.ORDER_LOCK,
                New With {.CCOMPANY_ID = pcCompId})
        End Function

    End Class

End Namespace
