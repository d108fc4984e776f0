' The host's part, and no more: it opens a model file in the host stand-in, sets the
' installation key that says where AUPReporter.xslt lies, and asks Reporter for the report.
' Usage: Example.exe model.xml [excel html csv], each switch True or False.
Imports Microsoft.Win32

Module Program
    Const Version As String = "1.0"

    Sub Main(args As String())
        Dim app As New AspenCustomModelerLibrary.AspenCustomModeler(args(0))
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\BelneLia\AMSystem\" & Version & "\Dir")
            key.SetValue("Bin", AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c))
        End Using
        Dim reporter As SelvaVik.Reporter
        If args.Length > 3 Then
            reporter = New SelvaVik.Reporter(Boolean.Parse(args(1)), Boolean.Parse(args(2)), Boolean.Parse(args(3)))
        Else
            reporter = New SelvaVik.Reporter()
        End If
        reporter.Application = app
        reporter.CreateReport(Version)
    End Sub
End Module
