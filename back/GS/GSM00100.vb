Imports System.Net.Mail
Imports IXVEVIKBack

Namespace GSM00100Back

    ''' <summary>One SMTP server record of a company.</summary>
    Public Class GSM00100DTO
        Public Property CCOMPANY_ID As String
        Public Property CSMTP_ID As String
        Public Property CDESCRIPTION As String
        Public Property CSMTP_HOST As String
        Public Property NSMTP_PORT As Integer
        Public Property CSENDER_EMAIL As String
    End Class

    ''' <summary>A test mail: sent through the stored SMTP record CSMTP_ID of CCOMPANY_ID to CEMAIL_TO.</summary>
    Public Class EmailDTO
        Public Property CCOMPANY_ID As String
        Public Property CSMTP_ID As String
        Public Property CEMAIL_TO As String
    End Class

    Public Class GSM00100Cls

        ''' <summary>
        ''' The trailing space lets BY_KEY or another WHERE clause be appended directly. One column
        ''' list serves the single read, SaveRecord's re-read, the list and the test send.
        ''' </summary>
        Private Const SELECT_RECORD As String =
            "SELECT CCOMPANY_ID, CSMTP_ID, CDESCRIPTION, CSMTP_HOST, NSMTP_PORT, CSENDER_EMAIL FROM SMTP_SERVER "
        Private Const BY_KEY As String = "WHERE CCOMPANY_ID = @CCOMPANY_ID AND CSMTP_ID = @CSMTP_ID"

        Public Function R_GetRecord(poEntity As GSM00100DTO) As GSM00100DTO
            Return DbHelper.GetRecord(Of GSM00100DTO)(SELECT_RECORD & BY_KEY, poEntity)
        End Function

        ''' <summary>
        ''' In AddMode an existing company and SMTP id throws before the insert. In EditMode an
        ''' update that touches no row throws "Record not found.". The key columns are never
        ''' updated, and the row returned is re-read from the table.
        ''' </summary>
        Public Function R_Save(poEntity As GSM00100DTO, poCRUDMode As eCRUDMode) As GSM00100DTO
            Return DbHelper.SaveRecord(poEntity, poCRUDMode, SELECT_RECORD & BY_KEY,
                "INSERT INTO SMTP_SERVER (CCOMPANY_ID, CSMTP_ID, CDESCRIPTION, CSMTP_HOST, NSMTP_PORT, CSENDER_EMAIL) " &
                "VALUES (@CCOMPANY_ID, @CSMTP_ID, @CDESCRIPTION, @CSMTP_HOST, @NSMTP_PORT, @CSENDER_EMAIL)",
                "UPDATE SMTP_SERVER SET CDESCRIPTION = @CDESCRIPTION, CSMTP_HOST = @CSMTP_HOST, NSMTP_PORT = @NSMTP_PORT, " &
                "CSENDER_EMAIL = @CSENDER_EMAIL " & BY_KEY)
        End Function

        Public Sub R_Delete(poEntity As GSM00100DTO)
            DbHelper.Execute("DELETE FROM SMTP_SERVER " & BY_KEY, poEntity)
        End Sub

        ''' <summary>True when no e-mail of the company was sent through the record.</summary>
        Public Function CheckDelete(poEntity As GSM00100DTO) As Boolean
            ' Only CSMTP_ID is selected, so just the row count matters. R_Delete does not run this
            ' check itself.
            Return DbHelper.Query(Of GSM00100DTO)("SELECT CSMTP_ID FROM EMAIL " & BY_KEY, poEntity).Count = 0
        End Function

        Public Sub TestSendEmail(poEntity As EmailDTO)
            ' GetRecord throws when the company has no such SMTP id, so no mail is attempted. Only
            ' CCOMPANY_ID and CSMTP_ID appear in the SQL, so CEMAIL_TO is not bound here.
            Dim loSmtp = DbHelper.GetRecord(Of GSM00100DTO)(SELECT_RECORD & BY_KEY, poEntity)
            ' The host and port come as stored, with no credentials set. Both client and message
            ' are disposed after the send, and a delivery failure from Send reaches the caller.
            Using loClient As New SmtpClient(loSmtp.CSMTP_HOST, loSmtp.NSMTP_PORT),
                  loMail As New MailMessage(loSmtp.CSENDER_EMAIL, poEntity.CEMAIL_TO, "Test e-mail",
                                            "A test e-mail sent through SMTP server " & loSmtp.CSMTP_ID & ".")
                loClient.Send(loMail)
            End Using
        End Sub

        Public Function getSMTPList(poEntity As GSM00100DTO) As List(Of GSM00100DTO)
            ' Reuses SELECT_RECORD with a company-only filter; every SMTP record of the company is
            ' listed in id order.
            Return DbHelper.Query(Of GSM00100DTO)(SELECT_RECORD & "WHERE CCOMPANY_ID = @CCOMPANY_ID ORDER BY CSMTP_ID", poEntity)
        End Function

    End Class

End Namespace
