' Hooks application startup to preload an embedded SQLite assembly, routes failed assembly lookups
' to that cache, and shows unhandled exceptions in a message box.
Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' Load runs before the resolve handler is attached, so the cache already holds the
            ' assembly when a lookup first fails.
            MailManager.EmbeddedAssembly.Load("MailManager.System.Data.SQLite.dll", "System.Data.SQLite.dll")
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf CurrentDomain_AssemblyResolve
        End Sub

        Private Sub UnhandledEvent(sender As Object, e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            HideSplashScreen()
            MsgBox(e.Exception.Message)
            MailManager.MyNewNTForm.notifyIcon.Dispose()
        End Sub

        Private Shared Function CurrentDomain_AssemblyResolve(sender As Object, args As ResolveEventArgs) As Reflection.Assembly
            Return MailManager.EmbeddedAssembly.Get(args.Name)
        End Function

    End Class

End Namespace
