Imports System.IO
Imports Xunit

''' <summary>The rules that the report jobs rest on.</summary>
Public Class ReportRuleTests

    <Fact>
    Public Sub ModelInputSummaryListsTheInputsThatTheSettingsCallFor()
        Dim folder As String = Nothing
        Run(False, False, True, folder)
        Dim lines As String() = File.ReadAllLines(Path.Combine(folder, "UtilityPlantReport.csv"))
        ' BLR1 has EffMethod Constant, TG1 not; BLR2 balances on fuel 1; MST1's interstage is an
        ' extraction, so its induction flow is left out; DEA fixes the vent ratio, not the flow.
        Dim expected As String() = {
            "Boiler, BLR1, Operational status, On, ", ", , Constant efficiency, 0.88, ", ", , Flue gas oxygen, 3.0, ",
            "DF_Boiler, BLR2, Operational status, On, ", ", , Fuel 2 flow, 8.0, t/h",
            "Stm_Turb, TG1, Outlet pressure, 4.5, bar",
            "MultiStageTurbine, MST1, Number of stages, 2, ", ", , Interstage type, Extraction, ", ", , Stage outlet pressure, 12.5, bar",
            ", , Extraction Flow, 5.0, t/h", ", , Constant efficiency, 0.8, ",
            "Deaerator, DEA, Operational status, On, ", ", , Deaerator pressure, 1.2, bar", ", , Vent ratio, 0.01, "}
        Assert.Equal(expected, lines.SkipWhile(Function(l) l <> expected(0)).Take(expected.Length))
    End Sub

    <Fact>
    Public Sub GeneralModelIsListedForAnyFixedPortWithThePortsValue()
        Dim folder As String = Nothing
        ' Only the first of the two steam inlets is fixed, and its note is a number.
        Run(False, False, True, folder, Function(model) model.Replace("value=""14.0"" units=""bar"" description=""Pressure"" fixed=""true""", "value=""14.0"" units=""bar"" description=""Pressure""").
            Replace("kind=""string"" value=""Condensate flash""", "kind=""real"" value=""7.5"""))
        Dim lines As String() = File.ReadAllLines(Path.Combine(folder, "UtilityPlantReport.csv"))
        Assert.Contains("GeneralModel, GM1, Total steam in SteamIn1 (7.5), 4.0, ", lines)
        Assert.Contains("Total steam in SteamIn1 (7.5), 4.0, ", lines)
    End Sub

    <Fact>
    Public Sub FarEndOfAConnectionIsFoundThroughAChainOfStreams()
        Dim folder As String = Nothing
        Dim reporter As Reporter = Run(False, False, False, folder)
        Assert.Equal("TG1", reporter.GetPortName("SteamOut(""SteamOut1"").Connection(""S6"")", "HPHDR", ""))
        ' S9 leaves LPHDR and feeds stream S10 inside H1, which reaches H1.Tracing.
        Assert.Equal("H1.Tracing", reporter.GetPortName("SteamOut(""SteamOut1"").Connection(""S9"")", "LPHDR", ""))
        Assert.Equal("LPHDR", reporter.GetPortName("SteamIn(""SteamIn1"").Connection(""S10"")", "H1.Tracing", "H1"))
    End Sub

    <Fact>
    Public Sub LongTablesGoOnOnNewPages()
        Dim folder As String = Nothing
        Run(False, False, False, folder)
        Dim page As String = ReadOutput(folder, "UtilityPlant.html")
        ' A page holds 36 lines with the table header: the summary's 36 rows just fit.
        Assert.DoesNotContain("Model Input Summary (continued)", page)
        ' The second steam header goes on on page 5, which names the block and the columns again.
        Assert.Matches("Page 4</p>[\s\S]*?Block: LPHDR   </b>[\s\S]*?Page 5</p>\s*<h2>Steam-Water Headers \(continued\)</h2>" &
                       "<b>Block: LPHDR   </b><b>Hierarchy: Flowsheet   </b><b>Type: SteamHeader</b><table>\s*<tr>\s*<td>Variable</td>", page)
    End Sub

    <Fact>
    Public Sub ReportFileInAFolderThatDoesNotExistIsReported()
        Dim folder As String = Nothing
        Using watcher As New MessageBoxWatcher()
            Run(False, True, False, folder, Function(model) model.Replace("HtmlReportFile=""""", "HtmlReportFile=""/no/such/folder/Plant.html"""))
            Assert.Equal({"Unable to create Report file ""/no/such/folder\PlantHTML.xml"". Please make sure that specified folder exists and is writable."}, watcher.Messages)
        End Using
        Assert.False(File.Exists(Path.Combine(folder, "UtilityPlant.html")))
    End Sub

    <Fact>
    Public Sub CategoryGetsATabForEachGroupOfTypesInTheModel()
        Dim folder As String = Nothing
        Dim reporter As Reporter = Run(False, False, False, folder)
        Dim groups As New List(Of Object), present As New List(Of Boolean)
        ' Fuel demands have two groups; the model holds a DemandFuel block but no Dual_Fuel_Demand.
        reporter.CreateExcelLists("Fuel Demands", Nothing, groups, present)
        Assert.Equal({True, False}, present)
        Assert.Equal("Dual Fuel Demands", reporter.GetWorkSheetString(groups, groups(1), "Fuel Demands"))
        reporter.CreateExcelLists("Switchable drives", Nothing, groups, present)
        Assert.Equal({False, False}, present)
        ' A category of one group always gets its tab.
        reporter.CreateExcelLists("Steam-Water Supplies", Nothing, groups, present)
        Assert.Equal({True}, present)
        Assert.Equal("Steam Supplies", reporter.GetWorkSheetString(groups, groups(0), "Steam-Water Supplies"))
    End Sub
End Class
