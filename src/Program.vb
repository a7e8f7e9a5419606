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
            ' Under Mono a help page is one more listener waiting on a thread of the pool, and so is each further channel
            ' the host would accept; one HTTP channel carries every call.
            loHost.Description.Behaviors.Find(Of Description.ServiceDebugBehavior)().HttpHelpPageEnabled = False
            loHost.Description.Behaviors.Add(New Description.ServiceThrottlingBehavior With {.MaxConcurrentSessions = 1})
            For Each loContract In loContracts
                loHost.AddServiceEndpoint(loContract, loBinding, "")
            Next
            loHosts.Add(loHost)
        Next
        ' Under Mono each host waits for its requests on a thread of the pool, and the pool starts only a few threads a
        ' second: the start returns once every host has its thread (or after a second a host), so that first calls don't
        ' time out.
        Threading.ThreadPool.SetMaxThreads(1000, 1000)
        Threading.ThreadPool.SetMinThreads(loHosts.Count * 2, 4)
        loHosts.ForEach(Sub(h) h.Open())
        Dim lnMax, lnFree, lnIo As Integer
        Threading.ThreadPool.GetMaxThreads(lnMax, lnIo)
        Dim ldUntil = Date.Now.AddSeconds(loHosts.Count)
        Do
            Threading.ThreadPool.GetAvailableThreads(lnFree, lnIo)
            If lnMax - lnFree >= loHosts.Count OrElse Date.Now > ldUntil Then Exit Do
            Threading.Thread.Sleep(100)
        Loop
        Return loHosts
    End Function

End Module
