Namespace IXVEVIKBack

    ''' <summary>A one-column result: the column VALUE.</summary>
    Public Class BFValue(Of T)
        Public Property VALUE As T
    End Class

    ''' <summary>What the facility-booking (BF) programs share: their pick-lists, one-value reads and the activation rule.</summary>
    Friend Module BFData

        ''' <summary>The company's properties the user sees (all of them when no user is given), as CCODE / CNAME.</summary>
        Public Const PROPERTY_LIST As String =
            "SELECT P.CPROPERTY_ID AS CCODE, P.CPROPERTY_NAME AS CNAME FROM PROPERTY P WHERE P.CCOMPANY_ID = @CCOMPANY_ID AND (@CUSER_ID IS NULL OR EXISTS " &
            "(SELECT 1 FROM USER_PROPERTY U WHERE U.CCOMPANY_ID = P.CCOMPANY_ID AND U.CUSER_ID = @CUSER_ID AND U.CPROPERTY_ID = P.CPROPERTY_ID)) ORDER BY P.CPROPERTY_ID"

        ''' <summary>The payment gateways in the language @CLANG_ID, as CCODE / CNAME.</summary>
        Public Const PAYMENT_GATEWAY_LIST As String =
            "SELECT CCODE, CNAME FROM CODE_LIST WHERE CLANG_ID = @CLANG_ID AND CCLASS_ID = 'BF_PAYMENT_GATEWAY' ORDER BY CCODE"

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
