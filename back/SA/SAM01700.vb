Imports IXVEVIKBack

Namespace SAM01700Back

    ''' <summary>A history row: user CUSER_ID did CACTION in program CPROGRAM_ID at DACCESS_TIME.</summary>
    Public Class SAM01700DTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CPROGRAM_ID As String
        ''' <summary>
        ''' SAI00100 tests this column with date() for its range filter.
        ''' </summary>
        Public Property DACCESS_TIME As DateTime
        Public Property CACTION As String
    End Class

    Public Class SAM01700Cls

        ''' <summary>
        ''' Returns the company's whole history, oldest first, with no date or user filter. SAI00100
        ''' counts and deletes from the same table by range.
        ''' </summary>
        Public Function GetHistory(pcCompId As String) As List(Of SAM01700DTO)
            Return DbHelper.Query(Of SAM01700DTO)(
                "SELECT CCOMPANY_ID, CUSER_ID, CPROGRAM_ID, DACCESS_TIME, CACTION FROM ACTIVITY_HISTORY " &
                "WHERE CCOMPANY_ID = @CCOMPANY_ID ORDER BY DACCESS_TIME", New With {.CCOMPANY_ID = pcCompId})
        End Function

    End Class

End Namespace
