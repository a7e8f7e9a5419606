Imports IXVEVIKBack

Namespace SAI00100Common

    Public Class SAI00100CountDTO
        Public Property NCOUNT As Integer
    End Class

End Namespace

Namespace SAI00100Back

    ''' <summary>
    ''' Activity-history housekeeping. The time range is two days "yyyy-MM-dd/yyyy-MM-dd", both included.
    ''' </summary>
    Public Class SAI00100Cls

        ''' <summary>
        ''' Count and delete share this clause, so both see the same rows. substr takes characters
        ''' 1–10 as the first day and 12–21 as the second, skipping the slash at 11.
        ''' </summary>
        Private Const FROM_FILTERED As String =
            " FROM ACTIVITY_HISTORY WHERE CCOMPANY_ID = @CCOMPANY_ID AND CUSER_ID = @CUSER_ID AND CPROGRAM_ID = @CPROGRAM_ID " &
            "AND date(DACCESS_TIME) BETWEEN substr(@CTIME_RANGE, 1, 10) AND substr(@CTIME_RANGE, 12, 10)"

        ''' <summary>
        ''' Builds the one parameter object that both queries bind, so count and delete filter
        ''' identically for the same arguments.
        ''' </summary>
        Private Shared Function Filter(pcCompanyId As String, pcTimeRange As String, pcUserId As String, pcProgram As String) As Object
            Return New With {.CCOMPANY_ID = pcCompanyId, .CTIME_RANGE = pcTimeRange, .CUSER_ID = pcUserId, .CPROGRAM_ID = pcProgram}
        End Function

        ''' <summary>
        ''' Takes row 0 of the result, because COUNT(*) without GROUP BY yields exactly one row even
        ''' when nothing matches.
        ''' </summary>
        Public Function GetCountHistory(pcCompanyId As String, pcTimeRange As String, pcUserId As String, pcProgram As String) As Integer
            Return DbHelper.Query(Of SAI00100Common.SAI00100CountDTO)("SELECT COUNT(*) AS NCOUNT" & FROM_FILTERED,
                Filter(pcCompanyId, pcTimeRange, pcUserId, pcProgram))(0).NCOUNT
        End Function

        Public Sub DeleteHistory(pcCompanyId As String, pcTimeRange As String, pcUserId As String, pcProgram As String)
            DbHelper.Execute("DELETE" & FROM_FILTERED, Filter(pcCompanyId, pcTimeRange, pcUserId, pcProgram))
        End Sub

    End Class

End Namespace
