Imports IXVEVIKBack

Namespace SAM01400Back

    ''' <summary>The security policy: one record for the whole system.</summary>
    Public Class GST0200DTO
        Public Property NPASSWORD_EXPIRY_DAYS As Integer
        Public Property NMIN_PASSWORD_LENGTH As Integer
    End Class

    Public Class GST0200Cls

        ''' <summary>
        ''' No WHERE and no ORDER BY, so the single-record rule rests on the table holding one row.
        ''' </summary>
        Private Const SELECT_RECORD As String = "SELECT NPASSWORD_EXPIRY_DAYS, NMIN_PASSWORD_LENGTH FROM SECURITY_POLICY"

        ''' <summary>
        ''' poEntity has no key fields, so nothing it holds narrows the read.
        ''' </summary>
        Public Function R_GetRecord(poEntity As GST0200DTO) As GST0200DTO
            Return DbHelper.GetRecord(Of GST0200DTO)(SELECT_RECORD, poEntity)
        End Function

        Public Function R_Save(poEntity As GST0200DTO, poCRUDMode As eCRUDMode) As GST0200DTO
            ' The update has no WHERE clause, so it rewrites every row of SECURITY_POLICY.
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD,
                "INSERT INTO SECURITY_POLICY (NPASSWORD_EXPIRY_DAYS, NMIN_PASSWORD_LENGTH) VALUES (@NPASSWORD_EXPIRY_DAYS, @NMIN_PASSWORD_LENGTH)",
                "UPDATE SECURITY_POLICY SET NPASSWORD_EXPIRY_DAYS = @NPASSWORD_EXPIRY_DAYS, NMIN_PASSWORD_LENGTH = @NMIN_PASSWORD_LENGTH")
        End Function

        Public Sub R_Delete(poEntity As GST0200DTO)
            ' Deletes every row; poEntity's values take no part in the statement.
            DbHelper.Execute("DELETE FROM SECURITY_POLICY", poEntity)
        End Sub

    End Class

    ''' <summary>A company whose policy differs from the security policy.</summary>
    Public Class GST0210DTO
        ''' <summary>
        ''' Keyed on CCOMPANY_ID. CCOMPANY_NAME is filled from COMPANY by the join and is written by
        ''' neither insert nor update.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CCOMPANY_NAME As String
        Public Property NPASSWORD_EXPIRY_DAYS As Integer
        Public Property NMIN_PASSWORD_LENGTH As Integer
    End Class

    ''' <summary>
    ''' Holds only the id and name, as fGetCompanyList returns them.
    ''' </summary>
    Public Class GST0210CompanyDTO
        Public Property CCOMPANY_ID As String
        Public Property CCOMPANY_NAME As String
    End Class

    Public Class GST0210Cls

        ''' <summary>
        ''' Ends with a space and has no WHERE, so R_GetRecord and R_Save append BY_KEY while
        ''' fGetCompanyExceptionList appends an ORDER BY instead. The LEFT JOIN keeps an exception
        ''' whose company is missing from COMPANY, with a null name.
        ''' </summary>
        Private Const SELECT_RECORD As String =
            "SELECT E.CCOMPANY_ID, C.CCOMPANY_NAME, E.NPASSWORD_EXPIRY_DAYS, E.NMIN_PASSWORD_LENGTH FROM COMPANY_POLICY_EXCEPTION E " &
            "LEFT JOIN COMPANY C ON C.CCOMPANY_ID = E.CCOMPANY_ID "
        Private Const BY_KEY As String = "WHERE E.CCOMPANY_ID = @CCOMPANY_ID"

        Public Function R_GetRecord(poEntity As GST0210DTO) As GST0210DTO
            Return DbHelper.GetRecord(Of GST0210DTO)(SELECT_RECORD & BY_KEY, poEntity)
        End Function

        ''' <summary>
        ''' The update changes only the two policy numbers and keeps CCOMPANY_ID as the key, so
        ''' moving an exception to another company takes a delete and an insert.
        ''' </summary>
        Public Function R_Save(poEntity As GST0210DTO, poCRUDMode As eCRUDMode) As GST0210DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD & BY_KEY,
                "INSERT INTO COMPANY_POLICY_EXCEPTION (CCOMPANY_ID, NPASSWORD_EXPIRY_DAYS, NMIN_PASSWORD_LENGTH) " &
                "VALUES (@CCOMPANY_ID, @NPASSWORD_EXPIRY_DAYS, @NMIN_PASSWORD_LENGTH)",
                "UPDATE COMPANY_POLICY_EXCEPTION SET NPASSWORD_EXPIRY_DAYS = @NPASSWORD_EXPIRY_DAYS, NMIN_PASSWORD_LENGTH = @NMIN_PASSWORD_LENGTH " &
                "WHERE CCOMPANY_ID = @CCOMPANY_ID")
        End Function

        Public Sub R_Delete(poEntity As GST0210DTO)
            DbHelper.Execute("DELETE FROM COMPANY_POLICY_EXCEPTION WHERE CCOMPANY_ID = @CCOMPANY_ID", poEntity)
        End Sub

        ''' <summary>
        ''' Lists every exception across all companies; it passes Nothing because the query has no
        ''' parameters.
        ''' </summary>
        Public Function fGetCompanyExceptionList() As List(Of GST0210DTO)
            Return DbHelper.Query(Of GST0210DTO)(SELECT_RECORD & "ORDER BY E.CCOMPANY_ID", Nothing)
        End Function

        ''' <summary>
        ''' Lists every company, whether or not it already has an exception.
        ''' </summary>
        Public Function fGetCompanyList() As List(Of GST0210CompanyDTO)
            Return DbHelper.Query(Of GST0210CompanyDTO)("SELECT CCOMPANY_ID, CCOMPANY_NAME FROM COMPANY ORDER BY CCOMPANY_ID", Nothing)
        End Function

    End Class

    ''' <summary>A user whose policy differs from the security policy.</summary>
    Public Class GST0220DTO
        ''' <summary>
        ''' Keyed on CCOMPANY_ID and CUSER_ID. CUSER_NAME comes from USERS by the join and is never
        ''' written.
        ''' </summary>
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CUSER_NAME As String
        Public Property NPASSWORD_EXPIRY_DAYS As Integer
        Public Property NMIN_PASSWORD_LENGTH As Integer
    End Class

    Public Class GST0220UserDTO
        Public Property CCOMPANY_ID As String
        Public Property CUSER_ID As String
        Public Property CUSER_NAME As String
    End Class

    Public Class GST0220Cls

        ''' <summary>
        ''' Has the same shape as GST0210's query, with a trailing space and no WHERE, so BY_KEY or
        ''' an ORDER BY is appended. The join matches users on company as well as on user id.
        ''' </summary>
        Private Const SELECT_RECORD As String =
            "SELECT E.CCOMPANY_ID, E.CUSER_ID, U.CUSER_NAME, E.NPASSWORD_EXPIRY_DAYS, E.NMIN_PASSWORD_LENGTH FROM USER_POLICY_EXCEPTION E " &
            "LEFT JOIN USERS U ON U.CCOMPANY_ID = E.CCOMPANY_ID AND U.CUSER_ID = E.CUSER_ID "
        Private Const BY_KEY As String = "WHERE E.CCOMPANY_ID = @CCOMPANY_ID AND E.CUSER_ID = @CUSER_ID"

        Public Function R_GetRecord(poEntity As GST0220DTO) As GST0220DTO
            Return DbHelper.GetRecord(Of GST0220DTO)(SELECT_RECORD & BY_KEY, poEntity)
        End Function

        ''' <summary>
        ''' Only the two numbers change on update; the company and user pair stays the key.
        ''' </summary>
        Public Function R_Save(poEntity As GST0220DTO, poCRUDMode As eCRUDMode) As GST0220DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD & BY_KEY,
                "INSERT INTO USER_POLICY_EXCEPTION (CCOMPANY_ID, CUSER_ID, NPASSWORD_EXPIRY_DAYS, NMIN_PASSWORD_LENGTH) " &
                "VALUES (@CCOMPANY_ID, @CUSER_ID, @NPASSWORD_EXPIRY_DAYS, @NMIN_PASSWORD_LENGTH)",
                "UPDATE USER_POLICY_EXCEPTION SET NPASSWORD_EXPIRY_DAYS = @NPASSWORD_EXPIRY_DAYS, NMIN_PASSWORD_LENGTH = @NMIN_PASSWORD_LENGTH " &
                "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CUSER_ID = @CUSER_ID")
        End Function

        Public Sub R_Delete(poEntity As GST0220DTO)
            DbHelper.Execute("DELETE FROM USER_POLICY_EXCEPTION WHERE CCOMPANY_ID = @CCOMPANY_ID AND CUSER_ID = @CUSER_ID", poEntity)
        End Sub

        Public Function fGetUserExceptionList() As List(Of GST0220DTO)
            Return DbHelper.Query(Of GST0220DTO)(SELECT_RECORD & "ORDER BY E.CCOMPANY_ID, E.CUSER_ID", Nothing)
        End Function

        ''' <summary>
        ''' Lists every user of every company, ordered by company and then by user.
        ''' </summary>
        Public Function fGetUserList() As List(Of GST0220UserDTO)
            Return DbHelper.Query(Of GST0220UserDTO)("SELECT CCOMPANY_ID, CUSER_ID, CUSER_NAME FROM USERS ORDER BY CCOMPANY_ID, CUSER_ID", Nothing)
        End Function

    End Class

    Public Class GST0230Cls

        ''' <summary>Marks every user's password expired.</summary>
        Public Sub sSetPasswordExpired()
            ' With no WHERE, every row of USERS is flagged in all companies, including users and
            ' companies that have a policy exception.
            DbHelper.Execute("UPDATE USERS SET LPASSWORD_EXPIRED = 1")
        End Sub

    End Class

End Namespace
