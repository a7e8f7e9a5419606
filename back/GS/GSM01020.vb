Imports IXVEVIKBack

Namespace GSM01000Back

    ''' <summary>The inputs of the approval-user lists.</summary>
    Public Class GSM01020DTO
        Public Property CCOMPANY_ID As String
        Public Property CDEPT_CODE As String
        Public Property CTRANS_CODE As String
        Public Property CUSER_ID As String
    End Class

    ''' <summary>A row of the approver, replacement and user lists.</summary>
    Public Class GSM01020UserDTO
        Public Property CUSER_ID As String
        Public Property CUSER_NAME As String
        Public Property NSEQUENCE As Integer
    End Class

    Public Class GSM01020DeptDTO
        Public Property CDEPT_CODE As String
        Public Property CDEPT_NAME As String
    End Class

    Public Class GSM01020Cls

        ''' <summary>The approvers of a transaction in a department, in their order.</summary>
        Public Function getListAppUser(poEntity As GSM01020DTO) As List(Of GSM01020UserDTO)
            ' The LEFT JOIN keeps an approver who has no USERS row, and such an approver's
            ' CUSER_NAME stays Nothing. Rows with equal NSEQUENCE are ordered by user id.
            ' poEntity.CUSER_ID is not bound, since the SQL does not name it.
            Return DbHelper.Query(Of GSM01020UserDTO)(
                "SELECT A.CUSER_ID, U.CUSER_NAME, A.NSEQUENCE FROM APPROVAL_USER A " &
                "LEFT JOIN USERS U ON U.CCOMPANY_ID = A.CCOMPANY_ID AND U.CUSER_ID = A.CUSER_ID " &
                "WHERE A.CCOMPANY_ID = @CCOMPANY_ID AND A.CDEPT_CODE = @CDEPT_CODE AND A.CTRANS_CODE = @CTRANS_CODE " &
                "ORDER BY A.NSEQUENCE, A.CUSER_ID", poEntity)
        End Function

        ''' <summary>The users who approve in place of the approver CUSER_ID.</summary>
        Public Function getReplacementList(poEntity As GSM01020DTO) As List(Of GSM01020UserDTO)
            ' CREPLACEMENT_ID is aliased to CUSER_ID so it lands in GSM01020UserDTO.CUSER_ID.
            ' NSEQUENCE is not selected and stays 0. All four properties of poEntity are bound,
            ' and CUSER_ID here names the approver being replaced.
            Return DbHelper.Query(Of GSM01020UserDTO)(
                "SELECT R.CREPLACEMENT_ID AS CUSER_ID, U.CUSER_NAME FROM APPROVAL_REPLACEMENT R " &
                "LEFT JOIN USERS U ON U.CCOMPANY_ID = R.CCOMPANY_ID AND U.CUSER_ID = R.CREPLACEMENT_ID " &
                "WHERE R.CCOMPANY_ID = @CCOMPANY_ID AND R.CDEPT_CODE = @CDEPT_CODE AND R.CTRANS_CODE = @CTRANS_CODE " &
                "AND R.CUSER_ID = @CUSER_ID ORDER BY R.CREPLACEMENT_ID", poEntity)
        End Function

        Public Function getListUser(poEntity As GSM01020DTO) As List(Of GSM01020UserDTO)
            Return DbHelper.Query(Of GSM01020UserDTO)(
                "SELECT CUSER_ID, CUSER_NAME FROM USERS WHERE CCOMPANY_ID = @CCOMPANY_ID ORDER BY CUSER_ID", poEntity)
        End Function

        ''' <summary>
        ''' Lists the company's departments by code, for picking the department the approver and
        ''' replacement lists are filtered on.
        ''' </summary>
        Public Function getDepartment(poEntity As GSM01020DTO) As List(Of GSM01020DeptDTO)
            Return DbHelper.Query(Of GSM01020DeptDTO)(
                "SELECT CDEPT_CODE, CDEPT_NAME FROM DEPARTMENT WHERE CCOMPANY_ID = @CCOMPANY_ID ORDER BY CDEPT_CODE", poEntity)
        End Function

    End Class

End Namespace
