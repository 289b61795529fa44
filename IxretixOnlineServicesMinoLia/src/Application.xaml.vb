' Startup override that calls SingleInstance.Make with "MinoLia" and this application before the
' base startup runs.
Imports System.Windows
Imports Ixretix.OnlineServices.OSCommon


Partial Public Class Application
    Inherits System.Windows.Application

    Protected Overrides Sub OnStartup(ByVal e As StartupEventArgs)
        SingleInstance.Make("MinoLia", Me)
        MyBase.OnStartup(e)
    End Sub

End Class
