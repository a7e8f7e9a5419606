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
            ' Reads the CODE_LIST class "MODULE" in poEntity.CLANG_ID; the company, user and
            ' property are not used.
            Return DbHelper.CodeList(Of GSM01100Common.GSM01100StreamDTO)("MODULE", poEntity.CLANG_ID)
        End Function

        ''' <summary>The transactions the property uses.</summary>
        Public Function GetTransactionList(poEntity As GSM01100DTO) As List(Of GSM01100Common.GSM01100StreamDTO)
            ' PROPERTY_TRANS is filtered by property id alone, and the name comes from TRANS_CODE
            ' of the same row's company. A transaction missing from TRANS_CODE is still listed,
            ' with CNAME Nothing.
            Return DbHelper.Query(Of GSM01100Common.GSM01100StreamDTO)(
                "SELECT P.CTRANS_CODE AS CCODE, T.CTRANS_NAME AS CNAME FROM PROPERTY_TRANS P " &
                "LEFT JOIN TRANS_CODE T ON T.CCOMPANY_ID = P.CCOMPANY_ID AND T.CTRANS_CODE = P.CTRANS_CODE " &
                "WHERE P.CPROPERTY_ID = @CPROPERTY_ID ORDER BY P.CTRANS_CODE", poEntity)
        End Function

        ''' <summary>The properties the user sees (all of the company when no user is given).</summary>
        Public Function GetCmbProperty(poEntity As GSM01100DTO) As List(Of GSM01100Common.GSM01100StreamDTO)
            ' When CUSER_ID is Nothing it is bound as DBNull, so "@CUSER_ID IS NULL" holds and
            ' every property of the company is listed. Otherwise only properties with a
            ' USER_PROPERTY row for that user appear.
            Return DbHelper.Query(Of GSM01100Common.GSM01100StreamDTO)(DbHelper.COMPANY_PROPERTY_LIST, poEntity)
        End Function

    End Class

End Namespace
