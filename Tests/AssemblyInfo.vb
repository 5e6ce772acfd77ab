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

    <DllImport("libX11.so.6")>
    Private Shared Function XOpenDisplay(Name As IntPtr) As IntPtr
    End Function

    ' A connection to the test display held while the tests run: Xvfb resets when its last client
    ' leaves and then refuses the next connection for a moment, and the program's windows, drawing
    ' and progress threads open and close theirs. The first window waits for it (at most ten seconds).
    Private Shared Display As IntPtr

    Public Sub New(Sink As IMessageSink)
        MyBase.New(Sink)
        XInitThreads()
        For Tries As Integer = 1 To 100
            Display = XOpenDisplay(IntPtr.Zero)
            If Display <> IntPtr.Zero Then Exit For
            Threading.Thread.Sleep(100)
        Next
    End Sub
End Class
