Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace IXVEVIKBack

    ''' <summary>
    ''' The one data-access helper: every @NAME in the SQL is bound by name from the property NAME of the
    ''' parameter object, and every result column is mapped onto the property of the same name.
    ''' </summary>
    Public Class DbHelper

        ''' <summary>The SQLite database file; the start sets it from the DatabaseFile setting.</summary>
        Public Shared Property DatabaseFile As String

        Private Shared Function Open(Optional pcConnectionString As String = Nothing) As SqliteConnection
            ' Enlist=N: every statement commits on its own, even on a thread that holds an ambient transaction.
            Dim loConn As New SqliteConnection(If(pcConnectionString, "Data Source=" & DatabaseFile) & ";Enlist=N")
            loConn.Open()
            Return loConn
        End Function

        Private Shared Function Command(poConn As SqliteConnection, pcSql As String, poParam As Object) As SqliteCommand
            Dim loCmd = New SqliteCommand(pcSql, poConn)
            For Each lcName In Regex.Matches(pcSql, "@(\w+)").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).Distinct()
                Dim loProp = poParam.GetType().GetProperty(lcName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If loProp Is Nothing Then Throw New ArgumentException("No value for parameter @" & lcName)
                loCmd.Parameters.AddWithValue("@" & lcName, If(loProp.GetValue(poParam), DBNull.Value))
            Next
            Return loCmd
        End Function

        ''' <summary>The properties of company @CCOMPANY_ID that user @CUSER_ID sees, as CCODE / CNAME.</summary>
        Public Const USER_PROPERTY_LIST As String =
            "SELECT P.CPROPERTY_ID AS CCODE, P.CPROPERTY_NAME AS CNAME FROM PROPERTY P JOIN USER_PROPERTY U ON U.CCOMPANY_ID = P.CCOMPANY_ID " &
            "AND U.CPROPERTY_ID = P.CPROPERTY_ID WHERE P.CCOMPANY_ID = @CCOMPANY_ID AND U.CUSER_ID = @CUSER_ID ORDER BY P.CPROPERTY_ID"

        ''' <summary>The same, or every property of the company when no @CUSER_ID is given.</summary>
        Public Const COMPANY_PROPERTY_LIST As String =
            "SELECT P.CPROPERTY_ID AS CCODE, P.CPROPERTY_NAME AS CNAME FROM PROPERTY P WHERE P.CCOMPANY_ID = @CCOMPANY_ID AND (@CUSER_ID IS NULL OR EXISTS " &
            "(SELECT 1 FROM USER_PROPERTY U WHERE U.CCOMPANY_ID = P.CCOMPANY_ID AND U.CUSER_ID = @CUSER_ID AND U.CPROPERTY_ID = P.CPROPERTY_ID)) ORDER BY P.CPROPERTY_ID"

        ''' <summary>The code set pcClass of CODE_LIST in the language pcLangId, as CCODE / CNAME.</summary>
        Public Shared Function CodeList(Of T As New)(pcClass As String, pcLangId As String) As List(Of T)
            Return Query(Of T)("SELECT CCODE, CNAME FROM CODE_LIST WHERE CLANG_ID = @CLANG_ID AND CCLASS_ID = @CCLASS_ID ORDER BY CCODE",
                               New With {.CLANG_ID = pcLangId, .CCLASS_ID = pcClass})
        End Function

        ''' <summary>Runs a statement (or a script when poParam is Nothing) and returns the rows it changed.</summary>
        Public Shared Function Execute(pcSql As String, Optional poParam As Object = Nothing) As Integer
            Using loConn = Open(), loCmd = Command(loConn, pcSql, poParam)
                Return loCmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>The rows of a query; on the database of pcConnectionString when one is given.</summary>
        Public Shared Function Query(Of T As New)(pcSql As String, poParam As Object, Optional pcConnectionString As String = Nothing) As List(Of T)
            Dim loRows As New List(Of T)
            Using loConn = Open(pcConnectionString), loCmd = Command(loConn, pcSql, poParam), loReader = loCmd.ExecuteReader()
                While loReader.Read()
                    Dim loRow As New T
                    For lnCol = 0 To loReader.FieldCount - 1
                        Dim loProp = GetType(T).GetProperty(loReader.GetName(lnCol), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                        If loProp Is Nothing OrElse loReader.IsDBNull(lnCol) Then Continue For
                        Dim loType = If(Nullable.GetUnderlyingType(loProp.PropertyType), loProp.PropertyType)
                        loProp.SetValue(loRow, Convert.ChangeType(loReader.GetValue(lnCol), loType))
                    Next
                    loRows.Add(loRow)
                End While
            End Using
            Return loRows
        End Function

        ''' <summary>The stored row for the keys in poKey; an error when there is none.</summary>
        Public Shared Function GetRecord(Of T As New)(pcSelect As String, poKey As Object) As T
            Dim loRows = Query(Of T)(pcSelect, poKey)
            If loRows.Count = 0 Then Throw New Exception("Record not found.")
            Return loRows(0)
        End Function

        ''' <summary>Inserts in AddMode (an error when the key exists), updates in EditMode (an error when it is missing); returns the stored row.</summary>
        Public Shared Function SaveRecord(Of T As New)(poEntity As T, poCRUDMode As eCRUDMode, pcSelect As String, pcInsert As String, pcUpdate As String) As T
            If poCRUDMode = eCRUDMode.AddMode Then
                If Query(Of T)(pcSelect, poEntity).Count > 0 Then Throw New Exception("Record already exists.")
                Execute(pcInsert, poEntity)
            ElseIf Execute(pcUpdate, poEntity) = 0 Then
                Throw New Exception("Record not found.")
            End If
            Return GetRecord(Of T)(pcSelect, poEntity)
        End Function

    End Class

End Namespace
