Imports IXVEVIKBack

Namespace AccessButtonBack

    ''' <summary>A program and the buttons (add, edit, delete) it may use.</summary>
    Public Class ProgramDTO
        Public Property CPROGRAM_ID As String
        Public Property CPROGRAM_NAME As String
        Public Property LADD As Boolean
        Public Property LEDIT As Boolean
        Public Property LDELETE As Boolean
    End Class

    Public Class AccessButtonCls

        Public Function getProgramList() As List(Of ProgramDTO)
            Return DbHelper.Query(Of ProgramDTO)("SELECT CPROGRAM_ID, CPROGRAM_NAME, LADD, LEDIT, LDELETE FROM PROGRAM ORDER BY CPROGRAM_ID", New Object)
        End Function

    End Class

End Namespace
