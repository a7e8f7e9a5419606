Imports System.Collections.Specialized
Imports System.Configuration
Imports IXVEVIKBack

''' <summary>
''' The start: applies back/schema.sql to the database file of the settings, then opens a ServiceHost for every
''' service class at BaseAddress + ClassName + ".svc" and runs until stopped.
''' </summary>
Public Module Program

    Public Sub Main()
        For Each loHost In Start(ConfigurationManager.AppSettings)
            For Each loEndpoint In loHost.Description.Endpoints
                Console.WriteLine(loEndpoint.Address.Uri)
            Next
        Next
        Console.WriteLine("Running; stop with Ctrl+C.")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    Public Function Start(poSettings As NameValueCollection) As List(Of ServiceHost)
        ' Each open host holds a few pool threads waiting for requests: have them at hand, or the first calls wait for the pool to grow.
        Threading.ThreadPool.SetMaxThreads(2000, 2000)
        Threading.ThreadPool.SetMinThreads(1000, 1000)
        DbHelper.DatabaseFile = poSettings("DatabaseFile")
        R_BackEnd.R_MailMergeBack.TemplateFolder = poSettings("MailMergeFolder")
        Using loSchema As New IO.StreamReader(GetType(DbHelper).Assembly.GetManifestResourceStream("schema.sql"))
            DbHelper.Execute(loSchema.ReadToEnd())
        End Using

        Dim loBinding As New BasicHttpBinding With {.MaxReceivedMessageSize = Integer.MaxValue, .MaxBufferSize = Integer.MaxValue,
            .ReaderQuotas = Xml.XmlDictionaryReaderQuotas.Max}
        Dim loHosts As New List(Of ServiceHost)
        For Each loType In GetType(Program).Assembly.GetTypes().Where(Function(t) t.IsClass AndAlso Not t.IsAbstract)
            Dim loContracts = loType.GetInterfaces().Where(Function(i) i.IsDefined(GetType(ServiceContractAttribute), False)).ToList()
            ' A contract that another one of the class inherits is served through that one.
            loContracts = loContracts.Where(Function(c) Not loContracts.Any(Function(o) o IsNot c AndAlso c.IsAssignableFrom(o))).ToList()
            If loContracts.Count = 0 Then Continue For
            Dim loHost As New ServiceHost(loType, New Uri(poSettings("BaseAddress") & loType.Name & ".svc"))
            For Each loContract In loContracts
                loHost.AddServiceEndpoint(loContract, loBinding, "")
            Next
            loHost.Open()
            loHosts.Add(loHost)
        Next
        Return loHosts
    End Function

End Module
