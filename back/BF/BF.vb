Namespace IXVEVIKBack

    ''' <summary>A one-column result: the column VALUE.</summary>
    Public Class BFValue(Of T)
        Public Property VALUE As T
    End Class

    ''' <summary>What the facility-booking (BF) programs share: one-value reads and the activation rule.</summary>
    Friend Module BFData

        ''' <summary>The column VALUE of the first row of pcSql; the type's default when there is none.</summary>
        Public Function Scalar(Of T)(pcSql As String, poParam As Object) As T
            Return DbHelper.Query(Of BFValue(Of T))(pcSql, poParam).Select(Function(r) r.VALUE).FirstOrDefault()
        End Function

        ''' <summary>Sets LACTIVE of the row of pcTable that pcWhere selects to poEntity.LACTIVE, refusing a row already in that status.</summary>
        Public Sub SetActive(pcTable As String, pcWhere As String, poEntity As Object, plActive As Boolean)
            If DbHelper.Execute($"UPDATE {pcTable} SET LACTIVE = @LACTIVE WHERE {pcWhere} AND LACTIVE <> @LACTIVE", poEntity) > 0 Then Return
            If DbHelper.Query(Of BFValue(Of Integer))($"SELECT 1 AS VALUE FROM {pcTable} WHERE {pcWhere}", poEntity).Count = 0 Then Throw New Exception("Record not found.")
            Throw New Exception(If(plActive, "The record is already active.", "The record is already inactive."))
        End Sub

    End Module

End Namespace
