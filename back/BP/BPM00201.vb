Imports IXVEVIKBack

Namespace BPM00200Back

    ''' <summary>One document of a tenant (table TENANT_DOCUMENT).</summary>
    Public Class BPM00201DTO
        Public Property CCOMPANY_ID As String
        Public Property CPROPERTY_ID As String
        Public Property CTENANT_ID As String
        ''' <summary>
        ''' CDOC_NO identifies a document only together with company, property and tenant.
        ''' </summary>
        Public Property CDOC_NO As String
        Public Property CDOC_NAME As String
    End Class

    Public Class BPM00201CLS

        ''' <summary>
        ''' SELECT_RECORD, the update and the delete share this key, so all three address the same
        ''' document.
        ''' </summary>
        Private Const BY_KEY As String = "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CPROPERTY_ID = @CPROPERTY_ID AND CTENANT_ID = @CTENANT_ID AND CDOC_NO = @CDOC_NO"
        ''' <summary>
        ''' Unlike the other classes, the key is already built into this select, so it fits
        ''' single-record reads only and not lists.
        ''' </summary>
        Private Const SELECT_RECORD As String = "SELECT CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CDOC_NO, CDOC_NAME FROM TENANT_DOCUMENT " & BY_KEY

        Public Function R_GetRecord(poEntity As BPM00201DTO) As BPM00201DTO
            Return DbHelper.GetRecord(Of BPM00201DTO)(SELECT_RECORD, poEntity)
        End Function

        Public Function R_Save(poEntity As BPM00201DTO, poCRUDMode As eCRUDMode) As BPM00201DTO
            ' The update writes only CDOC_NAME, so renumbering a document means deleting it and
            ' inserting it again.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO TENANT_DOCUMENT (CCOMPANY_ID, CPROPERTY_ID, CTENANT_ID, CDOC_NO, CDOC_NAME) VALUES (@CCOMPANY_ID, @CPROPERTY_ID, @CTENANT_ID, @CDOC_NO, @CDOC_NAME)",
                "UPDATE TENANT_DOCUMENT SET CDOC_NAME = @CDOC_NAME " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As BPM00201DTO)
            ' One document is removed, and the tenant's TENANT row stays.
            DbHelper.Execute("DELETE FROM TENANT_DOCUMENT " & BY_KEY, poEntity)
        End Sub

    End Class

End Namespace
