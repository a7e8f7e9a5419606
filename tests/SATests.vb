Imports SAM01300Common
Imports SAM01500Common
Imports SAM01600Back
Imports SAM01600Common
Imports SAM01700Back
Imports SAM02600Back
Imports SAM02600Common
Imports SAM02700Back
Imports SAM02700Common

Public Class SATests

    ''' <summary>
    ''' Each call writes one access row with the action fixed to Open; the time is given as text.
    ''' </summary>
    Private Shared Sub History(pcCompany As String, pcUser As String, pcProgram As String, pcTime As String)
        Sql("INSERT INTO ACTIVITY_HISTORY (CCOMPANY_ID, CUSER_ID, CPROGRAM_ID, DACCESS_TIME, CACTION) VALUES (@C, @U, @P, @T, 'Open')",
            New With {.C = pcCompany, .U = pcUser, .P = pcProgram, .T = pcTime})
    End Sub

    ''' <summary>
    ''' Every lock uses program P1 and user U1, so only company, record and time vary.
    ''' </summary>
    Private Shared Sub Lock(pcCompany As String, pcRecord As String, pcTime As String)
        Sql("INSERT INTO RECORD_LOCK (CCOMPANY_ID, CPROGRAM_ID, CRECORD_ID, CUSER_ID, DLOCK_TIME) VALUES (@C, 'P1', @R, 'U1', @T)",
            New With {.C = pcCompany, .R = pcRecord, .T = pcTime})
    End Sub

    <Fact>
    Public Sub HistoryIsCountedAndDeletedForCompanyTimeRangeUserAndProgram()
        ' The six rows cover the edges. Two January rows belong to U1 and P1, one of them at 23:59
        ' on the last day. One row falls on 1 February, and one row each differs only in user,
        ' program or company.
        History("SAI1", "U1", "P1", "2024-01-01 08:00:00")
        History("SAI1", "U1", "P1", "2024-01-31 23:59:00")
        History("SAI1", "U1", "P1", "2024-02-01 00:00:00")
        History("SAI1", "U2", "P1", "2024-01-10 08:00:00")
        History("SAI1", "U1", "P2", "2024-01-10 08:00:00")
        History("SAI2", "U1", "P1", "2024-01-10 08:00:00")
        Dim loClient = Client(Of ISAI00100Service)("SAI00100Service")

        ' Both January rows count, so the range end takes in all of 31 January. The range is
        ' passed as one "from/to" string.
        Assert.Equal(2, loClient.GetCountHistory("SAI1", "2024-01-01/2024-01-31", "U1", "P1"))
        loClient.DeleteHistory("SAI1", "2024-01-01/2024-01-31", "U1", "P1")
        Assert.Equal(0, loClient.GetCountHistory("SAI1", "2024-01-01/2024-01-31", "U1", "P1"))
        ' The delete kept to its range, so the 1 February row is still there.
        Assert.Equal(1, loClient.GetCountHistory("SAI1", "2024-02-01/2024-02-01", "U1", "P1"))
        ' U2's row is likewise untouched, since the delete named U1.
        Assert.Equal(1, loClient.GetCountHistory("SAI1", "2024-01-01/2024-01-31", "U2", "P1"))
    End Sub

    <Fact>
    Public Sub HistoryOfOneCompanyIsListed()
        History("S171", "U1", "P1", "2024-03-02 09:30:00")
        History("S171", "U2", "P2", "2024-03-01 09:30:00")
        History("S172", "U1", "P1", "2024-03-01 09:30:00")

        Dim loRows = Rows(Of ISAM01700StreamingService, SAM01700DTO)("SAM01700StreamingService", Function(c) c.GetHistory(), "CompId", "S171")
        ' S172 is left out, and rows come in access-time order: U2 on 1 March before U1 on 2
        ' March.
        Assert.Equal({"U2", "U1"}, loRows.Select(Function(r) r.CUSER_ID))
        ' The second row is U1's, and its time is read back as a DateTime.
        Assert.Equal(New DateTime(2024, 3, 2, 9, 30, 0), loRows(1).DACCESS_TIME)
    End Sub

    Private Shared Function Locks() As List(Of SAM01300DTOnon)
        ' The lock list spans companies, so only the S13 rows seeded here are kept.
        Return Stream(Of ISAM01300StreamingService, SAM01300DTOnon)("SAM01300StreamingService", Function(c) c.getLockingList()).
            Where(Function(r) r.CCOMPANY_ID.StartsWith("S13")).ToList()
    End Function

    <Fact>
    Public Sub EveryLockIsListedAndOneIsReleased()
        Sql("INSERT INTO USERS (CCOMPANY_ID, CUSER_ID, CUSER_NAME) VALUES ('S131', 'U1', 'Ann')")
        Lock("S131", "R1", "2024-01-01 10:00:00")
        Lock("S132", "R1", "2024-01-01 11:00:00")

        ' S132 has no USERS row, so its user name is empty and the text ends in a space.
        Assert.Equal({"S131 Ann", "S132 "}, Locks().Select(Function(r) r.CCOMPANY_ID & " " & r.CUSER_NAME))
        ' A lock is released by company, program and record.
        Client(Of ISAM01300Service)("SAM01300Service").Svc_R_Delete(New SAM01300Back.SAM01300DTO With {.CCOMPANY_ID = "S131", .CPROGRAM_ID = "P1", .CRECORD_ID = "R1"})
        Assert.Equal({"S132"}, Locks().Select(Function(r) r.CCOMPANY_ID))
    End Sub

    <Fact>
    Public Sub LocksOfOneCompanyAreListedAndOneIsReleased()
        Lock("S151", "R2", "2024-01-01 11:00:00")
        Lock("S151", "R1", "2024-01-01 10:00:00")
        Lock("S152", "R1", "2024-01-01 10:00:00")
        ' Each invocation streams again, so the list read after the release reflects it.
        Dim loList = Function() Stream(Of ISAM01500StreamingService, SAM01500DTOnon)("SAM01500StreamingService", Function(c) c.getLockingList(), "cCompId", "S151")

        ' Only S151's locks appear, with R1 first although it was inserted after R2; R1 also has
        ' the earlier time.
        Assert.Equal({"R1", "R2"}, loList().Select(Function(r) r.CRECORD_ID))
        Assert.Equal(New DateTime(2024, 1, 1, 10, 0, 0), loList()(0).DLOCK_TIME)
        Client(Of ISAM01500Service)("SAM01500Service").Svc_R_Delete(New SAM01500Back.SAM01500DTO With {.CCOMPANY_ID = "S151", .CPROGRAM_ID = "P1", .CRECORD_ID = "R1"})
        Assert.Equal({"R2"}, loList().Select(Function(r) r.CRECORD_ID))
    End Sub

    <Fact>
    Public Sub DatabaseSetupNamesTheServerAndDatabasesAndChecksACompany()
        Sql("INSERT INTO COMPANY (CCOMPANY_ID, CCOMPANY_NAME) VALUES ('S161', 'Setup')")
        ' This points at the database file these tests run on.
        Dim lcConnection = "Data Source=" & DbHelper.DatabaseFile

        Dim loServers = Stream(Of ISAM01600StreamingService, ServerDTOnon)("SAM01600StreamingService", Function(c) c.GetServerName(), "InstanceMode", "0")
        ' The single server row names this machine, and its version starts with 3.
        Assert.Equal(Environment.MachineName, loServers.Single().CSERVER_NAME)
        Assert.Matches("^3\.", loServers.Single().CVERSION)
        Dim loDatabases = Stream(Of ISAM01600StreamingService, DatabaseDTOnon)("SAM01600StreamingService", Function(c) c.GetDatabaseName(),
                                                                            "InstanceMode", "0", "ConnectionString", lcConnection)
        ' The database called main resolves to the full path of that same file.
        Assert.Equal(IO.Path.GetFullPath(DbHelper.DatabaseFile), loDatabases.Single(Function(r) r.CDATABASE_NAME = "main").CFILE_NAME)
        ' S161 is in COMPANY, so the check passes without a fault.
        Client(Of ISAM01600Service)("SAM01600Service").CheckCompany(New ParameterDTO With {.CCOMPANY_ID = "S161", .ConnectionString = lcConnection})
    End Sub

    <Fact>
    Public Sub CheckingACompanyFaultsWhenItsDatabaseLacksItOrIsMissing()
        Dim loClient = Client(Of ISAM01600Service)("SAM01600Service")
        ' This names a file under the temp folder that nothing here creates.
        Dim lcMissing = "Data Source=" & IO.Path.Combine(IO.Path.GetTempPath(), "S162-missing.db")

        ' S162 was never inserted, so checking it against the real file faults.
        Assert.Contains("not in the database", Fault(Sub() loClient.CheckCompany(New ParameterDTO With {.CCOMPANY_ID = "S162", .ConnectionString = "Data Source=" & DbHelper.DatabaseFile})))
        ' Pointing at the missing file faults too, as does listing its databases; the fault text
        ' is not pinned.
        Assert.NotEmpty(Fault(Sub() loClient.CheckCompany(New ParameterDTO With {.CCOMPANY_ID = "S162", .ConnectionString = lcMissing})))
        Assert.NotEmpty(Fault(Sub() Stream(Of ISAM01600StreamingService, DatabaseDTOnon)("SAM01600StreamingService", Function(c) c.GetDatabaseName(), "ConnectionString", lcMissing)))
        ' None of the calls above creates the missing file.
        Assert.False(IO.File.Exists(lcMissing.Substring("Data Source=".Length)))
    End Sub

    <Fact>
    Public Sub SystemParameterIsAddedEditedDeletedAndListed()
        Dim loClient = Client(Of ISAM02600Service)("SAM02600Service")
        loClient.Svc_R_Save(New SAM02600DTO With {.CPARAMETER_ID = "S26A", .CPARAMETER_NAME = "Page size", .CVALUE = "20"}, eCRUDMode.AddMode)
        loClient.Svc_R_Save(New SAM02600DTO With {.CPARAMETER_ID = "S26B", .CPARAMETER_NAME = "Timeout", .CVALUE = "30"}, eCRUDMode.AddMode)

        ' Edit returns the stored value, 50.
        Assert.Equal("50", loClient.Svc_R_Save(New SAM02600DTO With {.CPARAMETER_ID = "S26A", .CPARAMETER_NAME = "Page size", .CVALUE = "50"}, eCRUDMode.EditMode).CVALUE)
        loClient.Svc_R_Delete(New SAM02600DTO With {.CPARAMETER_ID = "S26B"})
        ' The deleted parameter can no longer be read.
        Assert.Contains("not found", Fault(Sub() loClient.Svc_R_GetRecord(New SAM02600DTO With {.CPARAMETER_ID = "S26B"})))
        Dim loRows = Stream(Of ISAM02600StreamingService, SAM02600DTOnon)("SAM02600StreamingService", Function(c) c.GetData())
        ' Among the S26 rows, only S26A remains, with its edited value.
        Assert.Equal({"S26A 50"}, loRows.Where(Function(r) r.CPARAMETER_ID.StartsWith("S26")).Select(Function(r) r.CPARAMETER_ID & " " & r.CVALUE))
    End Sub

    <Fact>
    Public Sub LanguageIsAddedEditedDeletedAndListed()
        Dim loClient = Client(Of ISAM02700Service)("SAM02700Service")
        loClient.Svc_R_Save(New SAM02700DTO With {.CLANG_ID = "S27A", .CLANG_NAME = "English"}, eCRUDMode.AddMode)
        loClient.Svc_R_Save(New SAM02700DTO With {.CLANG_ID = "S27B", .CLANG_NAME = "Bahasa"}, eCRUDMode.AddMode)

        ' Edit returns the new name.
        Assert.Equal("Bahasa Indonesia", loClient.Svc_R_Save(New SAM02700DTO With {.CLANG_ID = "S27B", .CLANG_NAME = "Bahasa Indonesia"}, eCRUDMode.EditMode).CLANG_NAME)
        Assert.Equal("English", loClient.Svc_R_GetRecord(New SAM02700DTO With {.CLANG_ID = "S27A"}).CLANG_NAME)
        loClient.Svc_R_Delete(New SAM02700DTO With {.CLANG_ID = "S27A"})
        Dim loRows = Stream(Of ISAM02700StreamingService, SAM02700DTOnon)("SAM02700StreamingService", Function(c) c.GetData())
        ' S27A was deleted, and S27B shows its edited name.
        Assert.Equal({"S27B Bahasa Indonesia"}, loRows.Where(Function(r) r.CLANG_ID.StartsWith("S27")).Select(Function(r) r.CLANG_ID & " " & r.CLANG_NAME))
    End Sub

End Class
