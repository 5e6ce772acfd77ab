Imports System.Runtime.InteropServices
Imports Xunit.Abstractions
Imports Xunit.Sdk

' Mono's Windows Forms runs one message loop at a time: tests that show forms must not run side by side.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: TestFramework("Tests.XThreads", "VATPro.Tests")>

''' <summary>
''' xunit's own framework, with Xlib made safe for threads before any window opens: the program's
''' worker threads show progress windows, and Mono's finalizer frees drawing resources, on the same
''' X display as the forms' thread (as Windows allows).
''' </summary>
Public Class XThreads
    Inherits XunitTestFramework

    <DllImport("libX11.so.6")>
    Private Shared Function XInitThreads() As Integer
    End Function

    Public Sub New(Sink As IMessageSink)
        MyBase.New(Sink)
        XInitThreads()
    End Sub
End Class
