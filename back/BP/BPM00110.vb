Imports IXVEVIKBack

Namespace BPM00500Back

    ''' <summary>One approver of an activity (table ACTIVITY_APPROVAL_USER), NSEQUENCE its place in the order.</summary>
    Public Class BPM00110DTO
        Public Property CCOMPANY_ID As String
        Public Property CAPPROVAL_CODE As String
        Public Property CUSER_ID As String
        Public Property CUSER_NAME As String
        ''' <summary>
        ''' NSEQUENCE is not part of BY_KEY, so an edit can change an approver's place in the order
        ''' without creating a new row.
        ''' </summary>
        Public Property NSEQUENCE As Integer
    End Class

    Public Class BPM00110CLS

        ''' <summary>
        ''' SELECT_APPROVER is Friend so it can be reused within the assembly, and its trailing
        ''' space lets a WHERE clause be appended. The LEFT JOIN keeps an approver even when USERS
        ''' has no matching row, leaving CUSER_NAME empty. USING (CCOMPANY_ID, CUSER_ID) matches
        ''' users of the same company only.
        ''' </summary>
        Friend Const SELECT_APPROVER As String =
            "SELECT CCOMPANY_ID, CAPPROVAL_CODE, CUSER_ID, CUSER_NAME, NSEQUENCE FROM ACTIVITY_APPROVAL_USER LEFT JOIN USERS USING (CCOMPANY_ID, CUSER_ID) "
        ''' <summary>
        ''' Reads, updates and deletes all use this one key, so they address the same approver row.
        ''' </summary>
        Private Const BY_KEY As String = "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CAPPROVAL_CODE = @CAPPROVAL_CODE AND CUSER_ID = @CUSER_ID"

        Public Function R_GetRecord(poEntity As BPM00110DTO) As BPM00110DTO
            Return DbHelper.GetRecord(Of BPM00110DTO)(SELECT_APPROVER & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As BPM00110DTO, poCRUDMode As eCRUDMode) As BPM00110DTO
            ' The update writes only NSEQUENCE, so moving an approval to another user or activity
            ' means deleting and inserting.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_APPROVER & BY_KEY,
                "INSERT INTO ACTIVITY_APPROVAL_USER (CCOMPANY_ID, CAPPROVAL_CODE, CUSER_ID, NSEQUENCE) VALUES (@CCOMPANY_ID, @CAPPROVAL_CODE, @CUSER_ID, @NSEQUENCE)",
                "UPDATE ACTIVITY_APPROVAL_USER SET NSEQUENCE = @NSEQUENCE " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As BPM00110DTO)
            DbHelper.Execute("DELETE FROM ACTIVITY_APPROVAL_USER " & BY_KEY, poEntity)
        End Sub

        ''' <summary>The user CUSER_ID of the company, with its name; an error when there is no such user.</summary>
        Public Function getUserDetailById(poEntity As BPM00110DTO) As BPM00110DTO
            ' Only CCOMPANY_ID and CUSER_ID of poEntity are used. The query selects no
            ' CAPPROVAL_CODE or NSEQUENCE.
            Return DbHelper.GetRecord(Of BPM00110DTO)(
                "SELECT CCOMPANY_ID, CUSER_ID, CUSER_NAME FROM USERS WHERE CCOMPANY_ID = @CCOMPANY_ID AND CUSER_ID = @CUSER_ID", poEntity)
        End Function

    End Class

End Namespace
