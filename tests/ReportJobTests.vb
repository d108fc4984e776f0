Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Microsoft.Win32
Imports Xunit

''' <summary>One test a job, through Reporter as the example joins it to the host.</summary>
Public Class ReportJobTests
    ''' <summary>
    ''' Namespace of the XML Spreadsheet 2003 format of the Excel job's workbook; every worksheet,
    ''' row, cell and attribute below is looked up in it.
    ''' </summary>
    Private Shared ReadOnly ss As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"

    <Fact>
    Public Sub HtmlReportWritesThePageNextToTheModel()
        Dim folder As String = Nothing
        ' The flags are Excel, HTML, CSV in that order, so this run writes only the HTML page. Run
        ' sets folder to the fresh temporary folder that holds the copied model, where the outputs
        ' are then read.
        Run(False, True, False, folder)
        Dim page As String = ReadOutput(folder, "UtilityPlant.html")
        Assert.Contains("Solution Report</h1>", page)
        Assert.Contains("<h2>Table of Contents</h2>", page)
        Assert.Contains("<p>Steam-Water Headers</p>", page)
        ' Value cells end in two spaces, so the match anchors on 412.345 followed by them, inside
        ' the STMIMP block's section.
        Assert.Matches("Block: STMIMP[^<]*</b>[\s\S]*?Outlet temperature</td>\s*<td class=""value"">412.345  </td>", page)
        Assert.Matches("Block: HPHDR[\s\S]*?From BLR1 </td>[\s\S]*?To TG1 </td>", page)
        ' Once the page is written, the intermediate XML file is expected to be gone from the
        ' folder.
        Assert.False(File.Exists(Path.Combine(folder, "UtilityPlantHTML.xml")))
    End Sub

    <Fact>
    Public Sub HtmlPageShowsTheLessThanSignsOfNotesAndTextValues()
        Dim folder As String = Nothing
        ' The entities in the model file decode to < and & in the notes and values, and the page
        ' is expected to escape them again rather than pass them through.
        Run(False, True, False, folder, Function(model) model.Replace("Winter design case", "Load &lt; 80% &amp; rising").
            Replace("value=""Condensate flash""", "value=""Flash &lt; 2 bar""").Replace("value=""On""", "value=""On &lt; 5h"""))
        Dim page As String = ReadOutput(folder, "UtilityPlant.html")
        Assert.Contains("<p>Notes: Load &lt; 80% &amp; rising</p>", page)
        Assert.Contains("<td>Total steam in SteamIn1 (Flash &lt; 2 bar)</td>", page)
        Assert.Contains("<td class=""value"">On &lt; 5h  </td>", page)
    End Sub

    <Fact>
    Public Sub CsvReportWritesTheTablesInTheSimulationFolder()
        Dim folder As String = Nothing
        Run(False, False, True, folder)
        Dim lines As String() = File.ReadAllLines(Path.Combine(folder, "UtilityPlantReport.csv"))
        Assert.Contains("Table of Contents", lines)
        ' The seven lines from the STMIMP heading are its name, hierarchy and type, a blank, the
        ' column heading, then one line per variable as name, value, units.
        Assert.Equal({"Block: STMIMP", "Hierarchy: Flowsheet", "Type: FeedSteam", "", "Variable , Value", "Outlet pressure, 42.0, bar", "Outlet temperature, 412.345, C"},
                     lines.SkipWhile(Function(l) l <> "Block: STMIMP").Take(7))
        Assert.Equal({"Block: Tracing", "Hierarchy: H1", "Type: DemandSteam"}, lines.SkipWhile(Function(l) l <> "Block: Tracing").Take(3))
        Assert.Contains("    From BLR1 , 20.0, t/h", lines)
    End Sub

    <Fact>
    Public Sub CsvReportOfAnUnsavedSimulationGoesToTheWorkingFolder()
        Dim folder As String = Nothing
        ' changeHost runs after the host loads the model and before CreateReport. The report
        ' therefore sees a simulation with an empty Path and the model's folder as the working
        ' folder, and the file is still expected there.
        Run(False, False, True, folder, changeHost:=Sub(app)
                                                        app.WorkingFolder = app.Simulation.Path
                                                        app.Simulation.Path = ""
                                                    End Sub)
        Assert.Contains("Block: STMIMP", File.ReadAllLines(Path.Combine(folder, "UtilityPlantReport.csv")))
    End Sub

    <Fact>
    Public Sub SignificantFiguresOfTheUserPreferenceChangeTheValues()
        Dim folder As String = Nothing
        ' Run passes this version name to CreateReport, so the preference written here under the
        ' current user is the one the report reads. Three figures turn 412.345 into 412, written
        ' 412.0.
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\AspenTech\AMSystem\SigFigTest\Settings\Preferences")
            key.SetValue("SigFig", 3)
        End Using
        Try
            Dim reporter As Reporter = Run(False, False, True, folder, version:="SigFigTest")
            Assert.Equal(3, reporter.DSigFig())
            Assert.Contains("Outlet temperature, 412.0, C", File.ReadAllLines(Path.Combine(folder, "UtilityPlantReport.csv")))
        Finally
            ' Removing the whole version key keeps later runs from finding a SigFig preference.
            Registry.CurrentUser.DeleteSubKeyTree("Software\AspenTech\AMSystem\SigFigTest")
        End Try
    End Sub

    <Fact>
    Public Sub StreamLookUpFindsTheStreamsOfEveryLevel()
        Dim folder As String = Nothing
        Dim reporter As Reporter = Run(False, False, False, folder)
        ' The list is filled before the dictionary is built from it. The count of 19 covers the
        ' streams of the top level and of H1 together.
        reporter.AllFullStreamNames = reporter.GetAllSFullStreamNames()
        reporter.GetAllFullStreamNamesAndStreamObjDictionary()
        Assert.Equal(19, reporter.AllFullStreamNames.Count)
        Assert.Contains("Streams(""S1"")", reporter.AllFullStreamNames)
        Assert.Equal("H1.Streams(""S10"")", reporter.FullStremNameToStreamObjDictionary("H1.Streams(""S10"")").GetPath())
        ' A name that does not resolve is reported and gets no stream, not the one before it.
        reporter.AllFullStreamNames = New List(Of String) From {"Streams(""S1"")", "Streams(""S99"")"}
        Using watcher As New MessageBoxWatcher()
            reporter.GetAllFullStreamNamesAndStreamObjDictionary()
            Assert.Single(watcher.Messages)
        End Using
        Assert.Null(reporter.FullStremNameToStreamObjDictionary("Streams(""S99"")"))
    End Sub

    <Fact>
    Public Sub BlockListingWritesEachBlocksNamesAndType()
        Dim folder As String = Nothing
        Dim reporter As Reporter = Run(False, False, True, folder)
        ' The listing goes to a late-bound FileSystemObject text stream, which must be closed
        ' before the file is read back.
        Dim listing As Object = New Scripting.FileSystemObject().CreateTextFile(Path.Combine(folder, "Blocks.txt"))
        reporter.GetAllBlocks(listing)
        listing.Close()
        Dim lines As String() = File.ReadAllLines(Path.Combine(folder, "Blocks.txt"))
        Assert.Equal({"Full Block Name: H1.Tracing", "Block: Tracing", "Hierarchy: H1", "Type: DemandSteam"},
                     lines.SkipWhile(Function(l) l <> "Full Block Name: H1.Tracing").Take(4))
        ' The listing opens with STMIMP, and every block gives the same four lines: full name,
        ' name, hierarchy, type.
        Assert.Equal({"Full Block Name: STMIMP", "Block: STMIMP", "Hierarchy: Flowsheet", "Type: FeedSteam"}, lines.Take(4))
    End Sub

    <Fact>
    Public Sub ExcelReportWritesTheWorkbookThenReportsThatExcelIsMissing()
        Dim workbook As XDocument = ExcelWorkbook()
        Dim sheets As List(Of String) = workbook.Root.Elements(ss + "Worksheet").Select(Function(w) w.Attribute(ss + "Name").Value).ToList()
        Assert.Equal({"Content", "Model Input Summary", "Steam-Water Headers"}, sheets.Take(3))
        Assert.Contains("Steam Supplies", sheets)
        ' Every link of the contents goes to a sheet of the workbook.
        Dim links As List(Of String) = Rows(workbook, "Content").SelectMany(Function(r) r.Elements(ss + "Cell")).Where(Function(c) c.Attribute(ss + "HRef") IsNot Nothing).Select(Function(c) c.Attribute(ss + "HRef").Value).ToList()
        Assert.Equal(sheets.Skip(1).Select(Function(s) "#'" & s & "'!A1"), links)
        Assert.Contains("Stage 1", Rows(workbook, "Model Input Summary").Select(Function(r) Texts(r)(2)))
        ' Rows are counted from zero over the whole sheet: row 5 carries the headings and units,
        ' and row 6 the first supply, STMIMP.
        Assert.Equal({"Name", "Hierarchy", "To", "bar", "C", "", "t/h"}, Texts(Rows(workbook, "Steam Supplies")(5)))
        Assert.Equal({"STMIMP", "Flowsheet", "HPHDR", "42.0", "412.345", "1.0", "35.5"}, Texts(Rows(workbook, "Steam Supplies")(6)))
        Assert.Equal({"PROC", "Flowsheet", "LPHDR"}, Texts(Rows(workbook, "Steam Demands")(6)).Take(3))
    End Sub

    <Fact>
    Public Sub WorkbookCellsKeepNamesAndValuesOfAnyKind()
        ' In this culture the comma groups thousands.
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Dim workbook As XDocument = ExcelWorkbook(Function(model) model.Replace("HPHDR", "HP&amp;HDR").Replace("kind=""real"" value=""42.0""", "kind=""string"" value=""&lt;none&gt;""").
            Replace("path='vfout' kind=""real"" value=""1.0""", "path='vfout' kind=""string"" value=""NaN""").Replace("path='Fout' kind=""real"" value=""35.5""", "path='Fout' kind=""string"" value=""1,234"""))
        Dim row As XElement = Rows(workbook, "Steam Supplies")(6)
        ' The ampersand and brackets come back unescaped, 1,234 is read as the number 1234, and
        ' NaN stays text.
        Assert.Equal({"STMIMP", "Flowsheet", "HP&HDR", "<none>", "412.345", "NaN", "1234"}, Texts(row))
        Assert.Equal({"String", "String", "String", "String", "Number", "String", "Number"}, row.Descendants(ss + "Data").Select(Function(d) d.Attribute(ss + "Type").Value))
    End Sub

    ''' <summary>Runs the Excel report and returns the workbook, read while the code's message is up.</summary>
    Private Shared Function ExcelWorkbook(Optional changeModel As Func(Of String, String) = Nothing) As XDocument
        Dim folder As String = Nothing, text As String = Nothing
        Using watcher As New MessageBoxWatcher()
            ' The XML is read while the message box is up because the file is gone once the run
            ' ends, as the check after the Using shows.
            watcher.WhileShown = Sub() text = File.ReadAllText(Path.Combine(folder, "UtilityPlantReportExcel.xml"))
            Run(True, False, False, folder, changeModel)
            ' The run is expected to raise exactly this one message, about the xlsx file.
            Assert.Equal({"Unable to create Excel report file UtilityPlant.xlsx. Please check that this file is not in use."}, watcher.Messages)
        End Using
        Assert.False(File.Exists(Path.Combine(folder, "UtilityPlantReportExcel.xml")))
        Return XDocument.Parse(text)
    End Function

    Private Shared Function Rows(workbook As XDocument, sheet As String) As List(Of XElement)
        ' First raises when no sheet has that name, so a missing tab fails the test at this point.
        Return workbook.Root.Elements(ss + "Worksheet").First(Function(w) w.Attribute(ss + "Name").Value = sheet).Descendants(ss + "Row").ToList()
    End Function

    Private Shared Function Texts(row As XElement) As String()
        ' Cell text is trimmed so that padded values compare equal to the bare strings in the
        ' assertions.
        Return row.Elements(ss + "Cell").Select(Function(c) c.Value.Trim()).ToArray()
    End Function
End Class
