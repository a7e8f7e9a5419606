Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports GSI00400Common
Imports GSM00100Back

Public Class GSM00100Tests

    ''' <summary>
    ''' Builds a record for company and id; host and port default so that a test can leave them out.
    ''' </summary>
    Private Shared Function Smtp(pcCompany As String, pcId As String, Optional pcHost As String = "mail.invalid", Optional pnPort As Integer = 25) As GSM00100DTO
        Return New GSM00100DTO With {.CCOMPANY_ID = pcCompany, .CSMTP_ID = pcId, .CDESCRIPTION = "Main server", .CSMTP_HOST = pcHost,
                                     .NSMTP_PORT = pnPort, .CSENDER_EMAIL = "noreply@example.com"}
    End Function

    <Fact>
    Public Sub SmtpRecordIsAddedReadEditedListedAndDeleted()
        Dim loClient = Client(Of IGSM00100Service)("GSM00100Service")
        loClient.Svc_R_Save(Smtp("GSM1001", "S1"), eCRUDMode.AddMode)
        Dim loEdit = Smtp("GSM1001", "S1", "smtp.example.com", 587)
        ' Saving in edit mode returns the stored record with the new port.
        Assert.Equal(587, loClient.Svc_R_Save(loEdit, eCRUDMode.EditMode).NSMTP_PORT)
        ' The key is company plus id, so a record with the old host still finds the edited one.
        Assert.Equal("smtp.example.com", loClient.Svc_R_GetRecord(Smtp("GSM1001", "S1")).CSMTP_HOST)

        ' The list is filtered by the company given in the context.
        Dim loList = Stream(Of IGSM00100StreamingService, GSM00100DTO)("GSM00100StreamingService", Function(c) c.getSMTPList(), "CCOMPANY_ID", "GSM1001")
        Assert.Equal({"S1"}, loList.Select(Function(r) r.CSMTP_ID))
        loClient.Svc_R_Delete(Smtp("GSM1001", "S1"))
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(Smtp("GSM1001", "S1"))))
    End Sub

    <Fact>
    Public Sub ARecordAnEmailWasSentThroughMayNotBeDeleted()
        ' S1 is referenced by email E1, and S2 by none.
        Sql("INSERT INTO SMTP_SERVER (CCOMPANY_ID, CSMTP_ID) VALUES ('GSM1002', 'S1'), ('GSM1002', 'S2')")
        Sql("INSERT INTO EMAIL (CCOMPANY_ID, CEMAIL_ID, CSMTP_ID) VALUES ('GSM1002', 'E1', 'S1')")
        Dim loClient = Client(Of IGSM00100Service)("GSM00100Service")
        ' CheckDelete answers False while an email row refers to the server.
        Assert.False(loClient.CheckDelete(Smtp("GSM1002", "S1")))
        Assert.True(loClient.CheckDelete(Smtp("GSM1002", "S2")))
    End Sub

    <Fact>
    Public Sub ATestMailGoesThroughTheStoredServer()
        ' Port 0 lets the system pick a free loopback port.
        Dim loListener As New TcpListener(IPAddress.Loopback, 0)
        loListener.Start()
        ' The dialogue runs on its own task and waits in AcceptTcpClient, so it is listening
        ' before the service connects.
        Dim loMail = Task.Run(Function() SmtpDialogue(loListener))
        ' The stored server points at the listener's actual port.
        Sql("INSERT INTO SMTP_SERVER (CCOMPANY_ID, CSMTP_ID, CSMTP_HOST, NSMTP_PORT, CSENDER_EMAIL) VALUES ('GSM1003', 'S1', '127.0.0.1', @NSMTP_PORT, @CSENDER_EMAIL)",
            New With {.NSMTP_PORT = DirectCast(loListener.LocalEndpoint, IPEndPoint).Port, .CSENDER_EMAIL = "a@example.com"})
        Dim loClient = Client(Of IGSM00100Service)("GSM00100Service")

        loClient.TestSendEmail(New EmailDTO With {.CCOMPANY_ID = "GSM1003", .CSMTP_ID = "S1", .CEMAIL_TO = "b@example.com"})
        ' Waits at most ten seconds, so a service that never connects fails the test instead of
        ' hanging it.
        Assert.True(loMail.Wait(10000))
        Assert.Contains("RCPT TO:<b@example.com>", loMail.Result)
        Assert.Contains("Subject: Test e-mail", loMail.Result)
        ' An unknown server id faults before any mail is sent.
        Assert.Contains("not found", Fault(Sub() loClient.TestSendEmail(New EmailDTO With {.CCOMPANY_ID = "GSM1003", .CSMTP_ID = "S9"})))
    End Sub

    ''' <summary>Answers one SMTP session on the listener; returns what the client sent.</summary>
    Private Shared Function SmtpDialogue(poListener As TcpListener) As String
        Dim loSent As New StringBuilder
        Using loTcp = poListener.AcceptTcpClient(), loReader As New StreamReader(loTcp.GetStream()),
              loWriter As New StreamWriter(loTcp.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
            ' SMTP opens with the server greeting; the client speaks only after it.
            loWriter.WriteLine("220 ready")
            ' True between the DATA reply and the lone dot that ends the message body.
            Dim llData = False
            Do
                Dim lcLine = loReader.ReadLine()
                ' ReadLine gives Nothing once the client closes the connection.
                If lcLine Is Nothing Then Exit Do
                loSent.AppendLine(lcLine)
                If llData Then
                    ' Body lines get no reply; only the terminating dot is acknowledged.
                    If lcLine = "." Then llData = False : loWriter.WriteLine("250 ok")
                ElseIf lcLine.StartsWith("DATA") Then
                    llData = True : loWriter.WriteLine("354 go on")
                ElseIf lcLine.StartsWith("QUIT") Then
                    ' QUIT ends the session after the goodbye reply.
                    loWriter.WriteLine("221 bye") : Exit Do
                Else
                    ' Every other command, such as HELO, EHLO, MAIL FROM or RCPT TO, is accepted
                    ' with 250.
                    loWriter.WriteLine("250 ok")
                End If
            Loop
        End Using
        ' The listener serves a single session and is stopped after it.
        poListener.Stop()
        Return loSent.ToString()
    End Function

    <Fact>
    Public Sub EmailInquiryListsTheCompanysEmails()
        Sql("INSERT INTO EMAIL (CCOMPANY_ID, CEMAIL_ID, CSUBJECT, CSTATUS) VALUES ('GSI1', 'E2', 'Invoice', 'QUEUED'), " &
            "('GSI1', 'E1', 'Receipt', 'SENT'), ('GSI2', 'E3', 'Other', 'SENT')")
        Dim loRows = Stream(Of IGSI00400StreamingService, GSI00400StreamDTO)("GSI00400StreamingService", Function(c) c.getEmailList(), "CCOMPANY_ID", "GSI1")
        ' Only GSI1's emails are listed, ordered by id: E1 comes first though E2 was inserted
        ' first.
        Assert.Equal({"E1:SENT", "E2:QUEUED"}, loRows.Select(Function(r) r.CEMAIL_ID & ":" & r.CSTATUS))
    End Sub

End Class
