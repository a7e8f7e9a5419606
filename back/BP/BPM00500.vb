Imports IXVEVIKBack

Namespace BPM00500Common

    ''' <summary>A row of the activity-approval list or pick-list, or of a list of users (approvers or candidates).</summary>
    Public Class BPM00500StreamDTO
        ''' <summary>
        ''' Different queries fill different subsets: the approval queries select none of the user
        ''' columns, and GetCmbUserList and GetMultipleAssignmentList select none of the approval
        ''' columns or NSEQUENCE.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CAPPROVAL_CODE As String
        Public Property CAPPROVAL_NAME As String
        Public Property LACTIVE As Boolean
        Public Property CUSER_ID As String
        Public Property CUSER_NAME As String
        Public Property NSEQUENCE As Integer
    End Class

End Namespace

Namespace BPM00500Back

    ''' <summary>An activity of a company that needs approval (table ACTIVITY_APPROVAL); CAPPROVAL_CODE is the activity code.</summary>
    Public Class BPM00500DTO
        Public Property CCOMPANY_ID As String
        Public Property CAPPROVAL_CODE As String
        Public Property CAPPROVAL_NAME As String
        Public Property LACTIVE As Boolean
    End Class

    Public Class BPM00500CLS

        ''' <summary>
        ''' The trailing space lets BY_KEY or another WHERE clause follow directly.
        ''' </summary>
        Private Const SELECT_APPROVAL As String = "SELECT CCOMPANY_ID, CAPPROVAL_CODE, CAPPROVAL_NAME, LACTIVE FROM ACTIVITY_APPROVAL "
        Private Const BY_KEY As String = "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CAPPROVAL_CODE = @CAPPROVAL_CODE"

        Public Function R_GetRecord(poEntity As BPM00500DTO) As BPM00500DTO
            ' The row is found by the company and activity code of poEntity.
            Return DbHelper.GetRecord(Of BPM00500DTO)(SELECT_APPROVAL & BY_KEY, poEntity)
        End Function

        Public Function R_Save(poEntity As BPM00500DTO, poCRUDMode As eCRUDMode) As BPM00500DTO
            ' The update sets only CAPPROVAL_NAME and LACTIVE, because company and code form the
            ' key in BY_KEY. Changing a code therefore takes a delete and a new insert.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_APPROVAL & BY_KEY,
                "INSERT INTO ACTIVITY_APPROVAL (CCOMPANY_ID, CAPPROVAL_CODE, CAPPROVAL_NAME, LACTIVE) VALUES (@CCOMPANY_ID, @CAPPROVAL_CODE, @CAPPROVAL_NAME, @LACTIVE)",
                "UPDATE ACTIVITY_APPROVAL SET CAPPROVAL_NAME = @CAPPROVAL_NAME, LACTIVE = @LACTIVE " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As BPM00500DTO)
            ' The delete matches only the two key columns, so the other properties of poEntity are
            ' ignored.
            DbHelper.Execute("DELETE FROM ACTIVITY_APPROVAL " & BY_KEY, poEntity)
        End Sub

        Public Function GetActivityApprovalList(pcCompanyId As String) As List(Of BPM00500Common.BPM00500StreamDTO)
            ' Returns every activity of the company, active or not, ordered by code.
            Return DbHelper.Query(Of BPM00500Common.BPM00500StreamDTO)(
                SELECT_APPROVAL & "WHERE CCOMPANY_ID = @CCOMPANY_ID ORDER BY CAPPROVAL_CODE", New With {.CCOMPANY_ID = pcCompanyId})
        End Function

        Public Function GetCmbApprovalList(pcCompanyId As String) As List(Of BPM00500Common.BPM00500StreamDTO)
            ' Unlike GetActivityApprovalList, keeps only rows with LACTIVE = 1, for the pick-list.
            Return DbHelper.Query(Of BPM00500Common.BPM00500StreamDTO)(
                SELECT_APPROVAL & "WHERE CCOMPANY_ID = @CCOMPANY_ID AND LACTIVE = 1 ORDER BY CAPPROVAL_CODE", New With {.CCOMPANY_ID = pcCompanyId})
        End Function

        Public Function GetCmbUserList(pcCompanyId As String) As List(Of BPM00500Common.BPM00500StreamDTO)
            ' Returns every user of the company, with no check of approver assignments.
            Return DbHelper.Query(Of BPM00500Common.BPM00500StreamDTO)(
                "SELECT CCOMPANY_ID, CUSER_ID, CUSER_NAME FROM USERS WHERE CCOMPANY_ID = @CCOMPANY_ID ORDER BY CUSER_ID", New With {.CCOMPANY_ID = pcCompanyId})
        End Function

        ''' <summary>The approvers of the activity, in their order.</summary>
        Public Function GetActivityApprovalUserList(pcCompanyId As String, pcApprovalCode As String) As List(Of BPM00500Common.BPM00500StreamDTO)
            ' Ties in NSEQUENCE are broken by user id: with two approvers at sequence 1, ADM and
            ' BOB, ADM comes first.
            Return DbHelper.Query(Of BPM00500Common.BPM00500StreamDTO)(
                BPM00110CLS.SELECT_APPROVER & "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CAPPROVAL_CODE = @CAPPROVAL_CODE ORDER BY NSEQUENCE, CUSER_ID",
                New With {.CCOMPANY_ID = pcCompanyId, .CAPPROVAL_CODE = pcApprovalCode})
        End Function

        ''' <summary>The company's users not yet approvers of the activity, to assign several at once.</summary>
        Public Function GetMultipleAssignmentList(pcCompanyId As String, pcApprovalCode As String) As List(Of BPM00500Common.BPM00500StreamDTO)
            ' NOT EXISTS drops users who already have an ACTIVITY_APPROVAL_USER row for this
            ' company and code. With users A, B and C and only B assigned, the list is A and C. A
            ' user assigned to a different activity code still appears.
            Return DbHelper.Query(Of BPM00500Common.BPM00500StreamDTO)(
                "SELECT CCOMPANY_ID, CUSER_ID, CUSER_NAME FROM USERS U WHERE CCOMPANY_ID = @CCOMPANY_ID AND NOT EXISTS (SELECT 1 FROM ACTIVITY_APPROVAL_USER A " &
                "WHERE A.CCOMPANY_ID = U.CCOMPANY_ID AND A.CAPPROVAL_CODE = @CAPPROVAL_CODE AND A.CUSER_ID = U.CUSER_ID) ORDER BY CUSER_ID",
                New With {.CCOMPANY_ID = pcCompanyId, .CAPPROVAL_CODE = pcApprovalCode})
        End Function

    End Class

End Namespace
