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

    <DllImport("libX11.so.6")>
    Private Shared Function XCloseDisplay(Display As IntPtr) As Integer
    End Function

    Public Sub New(Sink As IMessageSink)
        MyBase.New(Sink)
        XInitThreads()
        ' Xvfb may refuse the first connections for a moment after xvfb-run starts the tests: the
        ' first window waits until the display answers (at most 20 seconds).
        For Tries As Integer = 1 To 200
            Dim Display As IntPtr = XOpenDisplay(IntPtr.Zero)
            If Display <> IntPtr.Zero Then XCloseDisplay(Display) : Exit For
            Threading.Thread.Sleep(100)
        Next
    End Sub
End Class
