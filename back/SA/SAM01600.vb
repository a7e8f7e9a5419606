Imports IXVEVIKBack

Namespace SAM01600Common

    Public Class ServerDTOnon
        Public Property CSERVER_NAME As String
        Public Property CVERSION As String
    End Class

    Public Class DatabaseDTOnon
        Public Property CDATABASE_NAME As String
        Public Property CFILE_NAME As String
    End Class

End Namespace

Namespace SAM01600Back

    ''' <summary>InstanceMode and ConnectionString as the services set them; CCOMPANY_ID for CheckCompany.</summary>
    Public Class ParameterDTO
        Public Property InstanceMode As Integer
        Public Property ConnectionString As String
        Public Property CCOMPANY_ID As String
    End Class

    Public Class ServerDTO
        Inherits SAM01600Common.ServerDTOnon
    End Class

    Public Class DatabaseDTO
        Inherits SAM01600Common.DatabaseDTOnon
    End Class

    ''' <summary>
    ''' Database setup on SQLite: the engine runs inside this program, so the one server is this machine (in every
    ''' instance mode), and a connection string names a database file, which must exist.
    ''' </summary>
    Public Class SAM01600Cls

        Private Shared Function Existing(pcConnectionString As String) As String
            Return If(pcConnectionString Is Nothing, Nothing, pcConnectionString & ";FailIfMissing=True")
        End Function

        Public Function GetServerName(poParam As ParameterDTO) As List(Of SAM01600Common.ServerDTOnon)
            Return DbHelper.Query(Of SAM01600Common.ServerDTOnon)("SELECT @CSERVER_NAME AS CSERVER_NAME, sqlite_version() AS CVERSION",
                New With {.CSERVER_NAME = Environment.MachineName})
        End Function

        ''' <summary>The databases the connection reaches: its main file and those attached to it.</summary>
        Public Function GetDatabaseName(poParam As ParameterDTO) As List(Of SAM01600Common.DatabaseDTOnon)
            Return DbHelper.Query(Of SAM01600Common.DatabaseDTOnon)("SELECT name AS CDATABASE_NAME, file AS CFILE_NAME FROM pragma_database_list",
                Nothing, Existing(poParam.ConnectionString))
        End Function

        ''' <summary>The company's connection string must open a database that holds the company.</summary>
        Public Sub CheckCompany(poParam As ParameterDTO)
            If DbHelper.Query(Of ParameterDTO)("SELECT CCOMPANY_ID FROM COMPANY WHERE CCOMPANY_ID = @CCOMPANY_ID", poParam,
                                               Existing(poParam.ConnectionString)).Count = 0 Then
                Throw New Exception("Company " & poParam.CCOMPANY_ID & " is not in the database of this connection.")
            End If
        End Sub

    End Class

End Namespace
