Imports SAM01400Back

''' <summary>GST0200 security policy, GST0210/GST0220 its exceptions, GST0230 password expiry.</summary>
Public Class SAM01400Tests

    ''' <summary>
    ''' This class holds the single column read back from USERS, so the query can map it.
    ''' </summary>
    Private Class UserFlag
        Public Property LPASSWORD_EXPIRED As Boolean
    End Class

    <Fact>
    Public Sub PolicyIsAddedReadEditedAndDeleted()
        Dim loClient = Client(Of IGST0200Service)("GST0200Service")
        ' The policy is addressed by an empty DTO, so it acts as one record. Deleting it first
        ' lets the AddMode save below start from no record.
        loClient.Svc_R_Delete(New GST0200DTO)

        loClient.Svc_R_Save(New GST0200DTO With {.NPASSWORD_EXPIRY_DAYS = 90, .NMIN_PASSWORD_LENGTH = 8}, eCRUDMode.AddMode)
        ' With the record present, a second add faults.
        Assert.Contains("already exists", Fault(Sub() loClient.Svc_R_Save(New GST0200DTO, eCRUDMode.AddMode)))
        Assert.Equal(90, loClient.Svc_R_GetRecord(New GST0200DTO).NPASSWORD_EXPIRY_DAYS)
        ' Edit returns the record as saved, here with 30 days.
        Assert.Equal(30, loClient.Svc_R_Save(New GST0200DTO With {.NPASSWORD_EXPIRY_DAYS = 30}, eCRUDMode.EditMode).NPASSWORD_EXPIRY_DAYS)
        loClient.Svc_R_Delete(New GST0200DTO)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(New GST0200DTO)))
        ' After the delete, both reading and editing fault.
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_Save(New GST0200DTO, eCRUDMode.EditMode)))
    End Sub

    <Fact>
    Public Sub CompanyExceptionIsMaintainedAndListed()
        Sql("INSERT INTO COMPANY (CCOMPANY_ID, CCOMPANY_NAME) VALUES ('GST1A', 'Alpha'), ('GST1B', 'Beta')")
        Dim loClient = Client(Of IGST0210Service)("GST0210Service")

        ' The save fills in the company name from COMPANY, which is Alpha for GST1A.
        Assert.Equal("Alpha", loClient.Svc_R_Save(New GST0210DTO With {.CCOMPANY_ID = "GST1A", .NPASSWORD_EXPIRY_DAYS = 60}, eCRUDMode.AddMode).CCOMPANY_NAME)
        loClient.Svc_R_Save(New GST0210DTO With {.CCOMPANY_ID = "GST1A", .NPASSWORD_EXPIRY_DAYS = 45}, eCRUDMode.EditMode)
        Assert.Equal(45, loClient.Svc_R_GetRecord(New GST0210DTO With {.CCOMPANY_ID = "GST1A"}).NPASSWORD_EXPIRY_DAYS)
        ' The list is filtered to GST1 because other tests share the database. Only GST1A has an
        ' exception; Beta has none.
        Assert.Equal({"GST1A"}, loClient.svcGetCompanyExceptionList().Select(Function(r) r.CCOMPANY_ID).Where(Function(c) c.StartsWith("GST1")))
        ' The company list holds both companies, with or without an exception.
        Assert.Equal({"Alpha", "Beta"}, loClient.svcGetCompanyList().Where(Function(r) r.CCOMPANY_ID.StartsWith("GST1")).Select(Function(r) r.CCOMPANY_NAME))
        loClient.Svc_R_Delete(New GST0210DTO With {.CCOMPANY_ID = "GST1A"})
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_Save(New GST0210DTO With {.CCOMPANY_ID = "GST1A"}, eCRUDMode.EditMode)))
    End Sub

    <Fact>
    Public Sub UserExceptionIsMaintainedAndListed()
        Sql("INSERT INTO USERS (CCOMPANY_ID, CUSER_ID, CUSER_NAME) VALUES ('GST2', 'U1', 'Ann'), ('GST2', 'U2', 'Bob')")
        Dim loClient = Client(Of IGST0220Service)("GST0220Service")
        Dim loKey = New GST0220DTO With {.CCOMPANY_ID = "GST2", .CUSER_ID = "U2", .NMIN_PASSWORD_LENGTH = 12}

        ' The save returns the user's name from USERS.
        Assert.Equal("Bob", loClient.Svc_R_Save(loKey, eCRUDMode.AddMode).CUSER_NAME)
        Assert.Contains("already exists", Fault(Sub() loClient.Svc_R_Save(loKey, eCRUDMode.AddMode)))
        Assert.Equal(12, loClient.Svc_R_GetRecord(loKey).NMIN_PASSWORD_LENGTH)
        Assert.Equal({"U2"}, loClient.svcGetUserExceptionList().Where(Function(r) r.CCOMPANY_ID = "GST2").Select(Function(r) r.CUSER_ID))
        ' Both users appear in the user list, though only U2 has an exception.
        Assert.Equal({"Ann", "Bob"}, loClient.svcGetUserList().Where(Function(r) r.CCOMPANY_ID = "GST2").Select(Function(r) r.CUSER_NAME))
        loClient.Svc_R_Delete(loKey)
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(loKey)))
    End Sub

    <Fact>
    Public Sub PasswordsAreMarkedExpired()
        Sql("INSERT INTO USERS (CCOMPANY_ID, CUSER_ID, CUSER_NAME) VALUES ('GST3', 'U1', 'Ann'), ('GST3', 'U2', 'Bob')")
        ' The call takes no arguments, and both GST3 users come out flagged.
        Client(Of IGST0230Service)("GST0230Service").sSetPasswordExpired()
        Dim loFlags = DbHelper.Query(Of UserFlag)("SELECT LPASSWORD_EXPIRED FROM USERS WHERE CCOMPANY_ID = 'GST3'", Nothing)
        Assert.Equal({True, True}, loFlags.Select(Function(r) r.LPASSWORD_EXPIRED))
    End Sub

End Class
