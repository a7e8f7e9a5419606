Imports IXVEVIKBack

Namespace BPM00300Common

    ''' <summary>A row of the transaction list or of the property pick-list.</summary>
    Public Class BPM00300StreamDTO
        ''' <summary>
        ''' Rows from GetTransactionList fill only the first four properties, because that query
        ''' does not select CPROPERTY_ID or CPROPERTY_NAME.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CTRANSACTION_CODE As String
        Public Property CTRANSACTION_NAME As String
        Public Property LACTIVE As Boolean
        Public Property CPROPERTY_ID As String
        Public Property CPROPERTY_NAME As String
    End Class

End Namespace

Namespace BPM00300Back

    ''' <summary>One e-form transaction type of a company (table EFORM_TRANSACTION); CUSER_ID filters the property pick-list.</summary>
    Public Class BPM00300DTO
        Public Property CCOMPANY_ID As String
        Public Property CTRANSACTION_CODE As String
        Public Property CTRANSACTION_NAME As String
        Public Property LACTIVE As Boolean
        Public Property CUSER_ID As String
    End Class

    Public Class BPM00300CLS

        ''' <summary>
        ''' The trailing space lets a WHERE clause follow directly. Without it, the WHERE text would
        ''' run into the table name and the statement would fail.
        ''' </summary>
        Private Const SELECT_TRANSACTION As String = "SELECT CCOMPANY_ID, CTRANSACTION_CODE, CTRANSACTION_NAME, LACTIVE FROM EFORM_TRANSACTION "
        Private Const BY_KEY As String = "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CTRANSACTION_CODE = @CTRANSACTION_CODE"

        Public Function R_GetRecord(poEntity As BPM00300DTO) As BPM00300DTO
            ' The @ parameter names match the DTO's properties, so poEntity must carry CCOMPANY_ID
            ' and CTRANSACTION_CODE.
            Return DbHelper.GetRecord(Of BPM00300DTO)(SELECT_TRANSACTION & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As BPM00300DTO, poCRUDMode As eCRUDMode) As BPM00300DTO
            ' The update sets only CTRANSACTION_NAME and LACTIVE and finds the row through BY_KEY,
            ' so it never changes an existing record's company or code.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_TRANSACTION & BY_KEY,
                "INSERT INTO EFORM_TRANSACTION (CCOMPANY_ID, CTRANSACTION_CODE, CTRANSACTION_NAME, LACTIVE) VALUES (@CCOMPANY_ID, @CTRANSACTION_CODE, @CTRANSACTION_NAME, @LACTIVE)",
                "UPDATE EFORM_TRANSACTION SET CTRANSACTION_NAME = @CTRANSACTION_NAME, LACTIVE = @LACTIVE " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As BPM00300DTO)
            ' The delete matches only the key columns, so the name and LACTIVE of poEntity have no
            ' effect.
            DbHelper.Execute("DELETE FROM EFORM_TRANSACTION " & BY_KEY, poEntity)
        End Sub

        Public Function GetTransactionList(pcCompanyId As String) As List(Of BPM00300Common.BPM00300StreamDTO)
            ' There is no LACTIVE filter, so inactive transaction types are listed too, ordered by
            ' code.
            Return DbHelper.Query(Of BPM00300Common.BPM00300StreamDTO)(
                SELECT_TRANSACTION & "WHERE CCOMPANY_ID = @CCOMPANY_ID ORDER BY CTRANSACTION_CODE", New With {.CCOMPANY_ID = pcCompanyId})
        End Function

        Public Function GetCmbProperty(poEntity As BPM00300DTO) As List(Of BPM00300Common.BPM00300StreamDTO)
            ' The statement is a constant of BPM00200CLS, so an edit there changes this list as
            ' well.
            Return DbHelper.Query(Of BPM00300Common.BPM00300StreamDTO)(BPM00200Back.BPM00200CLS.PROPERTY_PICK_LIST, poEntity)
        End Function

    End Class

End Namespace
