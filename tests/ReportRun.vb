Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Microsoft.Win32

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs a report as the example does: the example's model, copied into a folder of its own,
''' opened in the host stand-in, with the Bin key set to the folder of AUPReporter.xslt.
''' </summary>
Friend Module ReportRun
    Friend Const Version As String = "Tests"

    Friend Function Run(excel As Boolean, html As Boolean, csv As Boolean, ByRef folder As String,
                        Optional changeModel As Func(Of String, String) = Nothing, Optional version As String = Version,
                        Optional changeHost As Action(Of AspenCustomModelerLibrary.AspenCustomModeler) = Nothing) As Reporter
        folder = Path.Combine(Path.GetTempPath(), "SelvaVik" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim model As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UtilityPlant.xml"))
        If changeModel IsNot Nothing Then model = changeModel(model)
        File.WriteAllText(Path.Combine(folder, "UtilityPlant.xml"), model)
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\BelneLia\AMSystem\" & version & "\Dir")
            key.SetValue("Bin", AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c))
        End Using
        Dim reporter As New Reporter(excel, html, csv)
        reporter.Application = New AspenCustomModelerLibrary.AspenCustomModeler(Path.Combine(folder, "UtilityPlant.xml"))
        changeHost?.Invoke(reporter.Application)
        reporter.CreateReport(version)
        Return reporter
    End Function

    Friend Function ReadOutput(folder As String, name As String) As String
        Return File.ReadAllText(Path.Combine(folder, name))
    End Function
End Module

''' <summary>
''' Answers the message boxes that the code shows: a timer on the test's thread ticks inside the
''' box's own loop, notes the message, runs WhileShown and closes the box.
''' </summary>
Friend Class MessageBoxWatcher
    Implements IDisposable
    Friend ReadOnly Messages As New List(Of String)
    Friend WhileShown As Action
    Private WithEvents mTimer As New Timer With {.Interval = 100}

    Friend Sub New()
        mTimer.Start()
    End Sub

    Private Sub OnTick(sender As Object, e As EventArgs) Handles mTimer.Tick
        For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
            If box.GetType().Name <> "MessageBoxForm" Then Continue For
            Messages.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            WhileShown?.Invoke()
            box.Close()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mTimer.Dispose()
    End Sub
End Class
