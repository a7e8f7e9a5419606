Imports IXVEVIKBack

Namespace GSM01100Common

    ''' <summary>A row of the module, transaction and property lists.</summary>
    Public Class GSM01100StreamDTO
        Public Property CCODE As String
        Public Property CNAME As String
    End Class

End Namespace

Namespace GSM01100Back

    Public Class GSM01100DTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CLANG_ID As String
    End Class

    Public Class GSM01100CLS

        Public Function GetCmbModule(poEntity As GSM01100DTO) As List(Of GSM01100Common.GSM01100StreamDTO)
            Return DbHelper.Query(Of GSM01100Common.GSM01100StreamDTO)(
                "SELECT CCODE, CNAME FROM CODE_LIST WHERE CLANG_ID = @CLANG_ID AND CCLASS_ID = 'MODULE' ORDER BY CCODE", poEntity)
        End Function

        ''' <summary>The transactions the property uses.</summary>
        Public Function GetTransactionList(poEntity As GSM01100DTO) As List(Of GSM01100Common.GSM01100StreamDTO)
            Return DbHelper.Query(Of GSM01100Common.GSM01100StreamDTO)(
                "SELECT P.CTRANS_CODE AS CCODE, T.CTRANS_NAME AS CNAME FROM PROPERTY_TRANS P " &
                "LEFT JOIN TRANS_CODE T ON T.CCOMPANY_ID = P.CCOMPANY_ID AND T.CTRANS_CODE = P.CTRANS_CODE " &
                "WHERE P.CPROPERTY_ID = @CPROPERTY_ID ORDER BY P.CTRANS_CODE", poEntity)
        End Function

        ''' <summary>The properties the user sees (all of the company when no user is given).</summary>
        Public Function GetCmbProperty(poEntity As GSM01100DTO) As List(Of GSM01100Common.GSM01100StreamDTO)
            Return DbHelper.Query(Of GSM01100Common.GSM01100StreamDTO)(
                "SELECT P.CPROPERTY_ID AS CCODE, P.CPROPERTY_NAME AS CNAME FROM PROPERTY P WHERE P.CCOMPANY_ID = @CCOMPANY_ID " &
                "AND (@CUSER_ID IS NULL OR EXISTS (SELECT 1 FROM USER_PROPERTY U WHERE U.CCOMPANY_ID = P.CCOMPANY_ID " &
                "AND U.CUSER_ID = @CUSER_ID AND U.CPROPERTY_ID = P.CPROPERTY_ID)) ORDER BY P.CPROPERTY_ID", poEntity)
        End Function

    End Class

End Namespace
