' Builds a report of the open flowsheet in up to four forms in one pass: an XML file that an XSLT
' stylesheet turns into HTML, an optional CSV file, and an optional SpreadsheetML file that Excel
' then saves as .xlsx. Output paths come from the global HtmlReportFile and ExcelReportFile
' settings, falling back to the simulation folder and then the working folder. The header is
' written directly. The helper routines run between the opening and closing tags, and each is
' handed oCsv, so the shared writers oXml, oExcel and oCsv stay open until the closing tags are
' written. Afterwards the XML is post-processed and transformed, and the intermediate XML files
' are deleted unless flags keep them.
Imports System.Xml.Xsl
Imports System.Xml.XPath
Imports System.IO
Imports System.Runtime.InteropServices

Imports System.Text

Imports Microsoft.Office.Interop.Excel

Partial Public Class Reporter
    ''' <summary>
    ''' The caller's version string is stored in the InternalVersion field before any other work.
    ''' </summary>
    Public Sub CreateReport(ByVal sInternalVersion As String)

        InternalVersion = sInternalVersion

        'Checking Sig fig
        DSigFig()
        ' oASF and oGlobal are fields that later steps read, so they are set before any block
        ' names or settings are fetched.
        oASF = Application.Simulation.Flowsheet
        oGlobal = oASF.Global
        ' bfMsgTwice is cleared so the Excel failure message box further down can appear once in
        ' this run.
        bfMsgTwice = False
        Call DeletemCWorkSheetInfo() ' Deleting global worksheet variables used in CreateApsenModel
        Application.Msg("Generating Report ...")
        msTitleVariable = ""
        bYesTitle = True
        ' bYesTitle is set to True just above, so msTitleVariable always ends up as "Variable"
        ' here.
        If bYesTitle Then msTitleVariable = "Variable"
        Dim sf As String
        Dim fsoCsv As Object
        Dim sXMLFileDir As String
        Dim sFileName As String

        Dim oCsv As Object
        oCsv = Nothing


        ' ibI and isbI number the Block and SubBlock elements; they are reset so each report
        ' starts its numbering again.
        ibI = 0
        isbI = 0

        AllFullBlockNamesByScript = oASF.InvokeLibraryScript("Utilities", "GetBlockNames")
        Call GetAllFullBlockNamesAndDictionary()
        sf = CStr(Application.ActiveDocument.Name)
        sf = Trim(sf)
        sAUFName = Path.GetFileNameWithoutExtension(sf)

        ' Each name is built by putting the model's base name in front of the field's current
        ' value, so a model "Plant.auf" with sfReportCSV holding "X" gives "PlantX.csv".
        sfReportCSV = sAUFName & sfReportCSV & ".csv"
        sfReportExcelXML = sAUFName & sfReportExcelXML & (".xml")
        sfReportExcelXLSX = sAUFName & ".xlsx"


        Dim sDirectory As String
        Dim sFilePath As String
        Dim sfReportHTMLXMLTemp As String
        sfReportHTMLXMLTemp = ""
        sDirectory = ""
        sFilePath = CStr(oGlobal.HtmlReportFile.value)
        ' With no HtmlReportFile setting, the XML goes to the simulation or working folder.
        ' Otherwise it takes the setting's directory, or the same fallback if the setting has
        ' none, plus the setting's base name. For example, "Out.html" gives "<folder>\Out"
        ' followed by the sfReportHTMLXML suffix and ".xml".
        If sFilePath = "" Then
            If Application.Simulation.Path <> "" Then
                sfReportHTMLXML = Application.Simulation.Path & "\" & sAUFName & sfReportHTMLXML & ".xml"
            Else
                sfReportHTMLXML = Application.WorkingFolder & "\" & sAUFName & sfReportHTMLXML & ".xml"
            End If
        Else
            sDirectory = System.IO.Path.GetDirectoryName(sFilePath)
            If sDirectory = "" Then
                If Application.Simulation.Path <> "" Then
                    sDirectory = Application.Simulation.Path
                Else
                    sDirectory = Application.WorkingFolder
                End If
            End If
            sfReportHTMLXMLTemp = System.IO.Path.GetFileNameWithoutExtension(sFilePath)
            sfReportHTMLXML = sDirectory & "\" & sfReportHTMLXMLTemp & sfReportHTMLXML & ".xml"
        End If


        ' An older XML file is removed first, after closing any writer still held from an earlier
        ' run. If it cannot be deleted, the report stops before any output file is created.
        If File.Exists(sfReportHTMLXML) Then
            Try
                If Not Equals(oXml, Nothing) Then
                    oXml.Close()
                    fsoXml = Nothing
                    oXml = Nothing
                End If
                File.Delete(sfReportHTMLXML)
            Catch ex As Exception
                MsgBox(ex.Message & ". File " & sfReportHTMLXML & " cannot be deleted. It is opened by another application!", vbExclamation, "Aspen Utilities Planner")
                Application.Msg("Report is not created.")
                Exit Sub
            End Try
        End If
        #Region "Create Report Files for CSV"
        ' The CSV file always goes to the simulation or working folder, whatever HtmlReportFile
        ' says. CreateTextFile's True argument overwrites an existing file.
        If bYesCsvReport Then
            fsoCsv = CreateObject("Scripting.FileSystemObject")
            If Application.Simulation.Path <> "" Then
                sCSVFile = Application.Simulation.Path & "\" & sfReportCSV
            Else
                sCSVFile = Application.WorkingFolder & "\" & sfReportCSV
            End If
            oCsv = fsoCsv.CreateTextFile(sCSVFile, True)
        End If


        sXMLFileDir = System.IO.Path.GetDirectoryName(sfReportHTMLXML)
        ' A directory that is not rooted, such as a relative one, makes the report stop. The CSV
        ' file opened above is closed before leaving.
        If Not System.IO.Path.IsPathRooted(sXMLFileDir) Then

            MsgBox("Path """ & sXMLFileDir & """ is not valid. Report is not created.", vbExclamation, "Aspen Utilities Planner")
            Application.Msg("Report is not created.")
            If bYesCsvReport Then oCsv.Close()
            Exit Sub
        End If
        fsoXml = CreateObject("Scripting.FileSystemObject")
        sXMLFile = sfReportHTMLXML
        Try
            ' The FileSystemObject arguments mean overwrite and write Unicode text.
            oXml = fsoXml.CreateTextFile(sXMLFile, True, True)
        Catch ex As Exception
            ' If the file cannot be created, the writer is closed, any partial file is removed
            ' without reporting errors, and the CSV writer is closed before the report stops.
            If Not Equals(oXml, Nothing) Then
                oXml.Close()
                fsoXml = Nothing
                oXml = Nothing
            End If
            If File.Exists(sfReportHTMLXML) Then
                Try
                    File.Delete(sfReportHTMLXML)
                Catch ex1 As Exception

                End Try
            End If
            MsgBox("Unable to create Report file """ & sXMLFile & """. Please make sure that specified folder exists and is writable.", vbExclamation, "Aspen Utilities Planner")
            Application.Msg("Report is not created.")
            If bYesCsvReport Then oCsv.Close()
            Exit Sub
        End Try

        fsoExcel = CreateObject("Scripting.FileSystemObject")
        If Application.Simulation.Path <> "" Then
            sExcelFile = Application.Simulation.Path & "\" & sfReportExcelXML
        Else
            sExcelFile = Application.WorkingFolder & "\" & sfReportExcelXML
        End If

        ' The old SpreadsheetML file is deleted even when bYesExcelReport is False. If the delete
        ' fails, the already open XML and CSV writers are closed before leaving.
        If File.Exists(sExcelFile) = True Then
            Try
                If Not Equals(oExcel, Nothing) Then
                    oExcel.Close()
                    fsoExcel = Nothing
                    oExcel = Nothing
                End If

                File.Delete(sExcelFile)
            Catch ex As Exception
                MsgBox(ex.Message & ". File " & sExcelFile & " cannot be deleted. It is opened by another application!", vbExclamation, "Aspen Utilities Planner")
                Application.Msg("XML Excel Report is not created.")
                oXml.Close()
                If bYesCsvReport Then oCsv.Close()
                Exit Sub
            End Try

        End If
        If bYesExcelReport Then
            ' The SpreadsheetML prologue, styles and the "Content" worksheet and table headers
            ' must be written before any rows are added to this file.
            oExcel = fsoExcel.CreateTextFile(sExcelFile, True, True)

            Call CreateExcelProcessingInstruction()
            Call CreateExcelStyles()
            Call CreateWorkSheetHeader("Content")
            Call CreateTableHeader1(384, 2)
        End If
        oXml.WriteLine("<?xml version=""1.0"" encoding=""utf-8""?>")

        #End Region
        ' Report holds Block, which holds SubBlock. The counters are incremented before use, so
        ' the first Block and SubBlock get index 1.
        oXml.WriteLine("<Report>")
        ibI = ibI + 1
        oXml.WriteLine(sW3 & "<Block" & sbIndex & ibI.ToString & """>")
        If bYesCsvReport Then
            oCsv.WriteLine(sReportTitle)
            oCsv.WriteLine()
        End If
        If bYesPages Then
            ' Page numbering restarts at 1 for each report.
            miPageNum = 1
            bPageInBlock = False
            Call WritePage(miPageNum, sW6)
        End If
        oXml.WriteLine(sW6 & "<TitleR>" & sReportTitle & "</TitleR>")
        isbI = isbI + 1
        oXml.WriteLine(sW6 & "<SubBlock" & ssbIndex & isbI.ToString & """>")
        If bYesCsvReport Then
            oCsv.WriteLine(GenerationTime)
            oCsv.WriteLine()
        End If
        oXml.WriteLine(sW9 & "<Date>" & GenerationTime & "</Date>")
        sFileName = CType(Application.ActiveDocument.FullName, String)

        If bYesCsvReport Then
            oCsv.WriteLine("Model File: " & sFileName)
            oCsv.WriteLine()
        End If
        oXml.WriteLine(sW9 & "<InputFile>" & "Model File: " & sFileName & "</InputFile>")
        Dim sModelfile As String
        Dim sNotes As String
        Dim sNoteLine As String
        sModelfile = "Model File: " & sFileName
        sNotes = CStr(oASF.UserNotes.value)
        sNoteLine = ""
        If bYesCsvReport Then
            oCsv.WriteLine("Notes: " & sNotes)
            oCsv.WriteLine()
        End If
        ' Only "<" is escaped in the notes here. Ampersands are escaped later by the pass over the
        ' whole file.
        oXml.WriteLine(sW9 & "<Notes>" & "Notes: " & Replace(sNotes, "<", "&lt;") & "</Notes>")
        sNoteLine = "Notes: " & sNotes
        ' These Excel rows repeat the CSV header lines: title, date, model file, notes and blank
        ' separators.
        If bYesExcelReport Then
            'Title
            Call CreateRow1(sReportTitle, 2, 3)
            Call CreateRow1(sW0, 0, 3)

            'Date
            Call CreateRow1(GenerationTime, 0, 3)

            'Model file
            Call CreateRow1(sModelfile, 0, 3)

            'notes
            If sNoteLine <> "" Then Call CreateRow1(sNoteLine, 0, 3)

            'Blank line
            Call CreateRow1(sW0, 0, 3)
        End If

        ' The category flags are read first. The Excel tab list and table contents are gathered
        ' only when the Excel report is on.
        Call GetCategory1Flag
        Call GetCategory2Flag
        Call GetCategory3Flags
        If bYesExcelReport Then
            Call GetListExcelTabs
            Call GetExcelTableContents
        End If

        ' GetTableContents3 runs before the closing tags below, so its output ends up inside the
        ' first SubBlock.
        Call GetTableContents3(oCsv)

        If bYesCsvReport Then
            oCsv.WriteLine()
        End If

        ' These lines close the first Block and, for Excel, the "Content" worksheet opened at the
        ' start.
        oXml.WriteLine(sW6 & "</SubBlock>")
        oXml.WriteLine(sW3 & "</Block>")
        If bYesExcelReport Then
            oExcel.WriteLine(SL(2) & "</ss:Table>")

            oExcel.WriteLine(SL(1) & "</ss:Worksheet>")
        End If

        'This part is main block
        Call GetParse1(oCsv)

        If bYesCsvReport Then
            oCsv.WriteLine()
        End If

        Call GetParse2(oCsv)

        If bYesCsvReport Then
            oCsv.WriteLine()
        End If

        Call GetParse3(oCsv)

        ' oCsv is only set when bYesCsvReport is True, so every use of it stays behind this flag.
        If bYesCsvReport Then
            oCsv.WriteLine()
            oCsv.Close()
        End If
        'set oCsv to nothing in case not needed
        oCsv = Nothing

        ' The XML writer must be closed before the file is read back in full below.
        oXml.WriteLine("</Report>")
        oXml.Close()
        fsoXml = Nothing
        oXml = Nothing

        If bYesExcelReport Then
            oExcel.WriteLine("</ss:Workbook>")
            oExcel.Close()
            oExcel = Nothing
        End If

        fsoExcel = Nothing

        ' Reading the created xml file, replacing & with &amp; which is a supported html entity,
        ' except in the &lt; written for a less-than sign in the text
        File.WriteAllText(sXMLFile, Text.RegularExpressions.Regex.Replace(File.ReadAllText(sXMLFile), "&(?!lt;)", "&amp;"))
        ' ------------------- Creating html file --------------------------
        Dim writer As StringWriter
        Dim myXslTrans As XslCompiledTransform
        myXslTrans = New XslCompiledTransform()
        Dim sXSLTFile As String
        sXSLTFile = AUPXSLTFileDir() & "\AUPReporter.xslt"
        ' The stylesheet comes from the folder returned by AUPXSLTFileDir. The transform writes
        ' into memory and is saved to disk afterwards.
        myXslTrans.Load(sXSLTFile)
        Dim myXPathDoc As XPathDocument
        myXPathDoc = New XPathDocument(sXMLFile)

        writer = New StringWriter()
        myXslTrans.Transform(myXPathDoc, Nothing, writer)
        writer.Flush()
        'Create the file.
        SetFileContents(sXMLFile.Replace("HTML.xml", ".html"), writer.ToString())

        Dim blExcelFileExcelAsExcel As Boolean

        blExcelFileExcelAsExcel = False
        If bYesExcelReport Then
            ' When CheckXLSXExistAndOpen returns True, the .xlsx conversion below is skipped.
            blExcelFileExcelAsExcel = CheckXLSXExistAndOpen()
        End If

        If bYesHtmlReport Then
            ' The "Report created." message appears only when the HTML report is on.
            Process.Start("iexplore.exe", sXMLFile.Replace("HTML.xml", ".html"))
            Application.Msg("Report created.")

        End If


        If Not blExcelFileExcelAsExcel AndAlso bYesExcelReport Then
            ' This local oExcel is the Excel application and hides the field of the same name,
            ' which is the SpreadsheetML text writer, until End If.
            Dim oExcel As Microsoft.Office.Interop.Excel.Application
            Dim oBooks As Microsoft.Office.Interop.Excel.Workbook

            oExcel = Nothing
            Try
                oExcel = CreateObject("Excel.Application")
                oExcel.Visible = False
                oBooks = oExcel.Workbooks.OpenXML(sExcelFile)
                Dim sExcelFileExcelXLSX As String
                Dim sDirectoryName As String
                Dim sFilePathXLSX As String
                Dim sfReportExcelXLSXTemp As String
                ' Unlike the HTML path, this keeps the full file name of the setting, extension
                ' included. An empty directory falls back to the simulation or working folder.
                sFilePathXLSX = CStr(oGlobal.ExcelReportFile.value)
                If sFilePathXLSX = "" Then
                    If Application.Simulation.Path <> "" Then
                        sExcelFileExcelXLSX = Application.Simulation.Path & "\" & sfReportExcelXLSX
                    Else
                        sExcelFileExcelXLSX = Application.WorkingFolder & "\" & sfReportExcelXLSX
                    End If
                Else
                    sDirectoryName = System.IO.Path.GetDirectoryName(sFilePathXLSX)
                    sfReportExcelXLSXTemp = System.IO.Path.GetFileName(sFilePathXLSX)
                    If sDirectoryName = "" Then
                        If Application.Simulation.Path <> "" Then
                            sDirectoryName = Application.Simulation.Path
                        Else
                            sDirectoryName = Application.WorkingFolder
                        End If
                    End If
                    sExcelFileExcelXLSX = sDirectoryName & "\" & sfReportExcelXLSXTemp
                End If
                ' If the delete fails, control goes to the outer Catch below.
                If File.Exists(sExcelFileExcelXLSX) Then
                    File.Delete(sExcelFileExcelXLSX)
                End If

                'check directory exists
                Dim sXMLFileDirExcel As String
                sXMLFileDirExcel = System.IO.Path.GetDirectoryName(sExcelFileExcelXLSX)
                If Not System.IO.Path.IsPathRooted(sXMLFileDirExcel) Then
                    MsgBox("Path """ & sXMLFileDirExcel & """ is not valid. Excel Report is not created.", vbExclamation, "Aspen Utilities Planner")
                Else
                    Try
                        Dim vFileFormat As Object
                        ' 51 is Excel's xlOpenXMLWorkbook format, which matches the .xlsx name.
                        vFileFormat = 51
                        oExcel.ActiveWorkbook.SaveAs(sExcelFileExcelXLSX, vFileFormat)
                    Catch ex As Exception
                        Call Kill_Excel(oExcel)
                        MsgBox("Unable to create Excel Report file """ & sExcelFileExcelXLSX & """. Please make sure that specified folder exists and is writable.", vbExclamation, "Aspen Utilities Planner")
                        Application.Msg("Excel Report is not created.")
                    End Try
                End If
                ' After a failed SaveAs, Kill_Excel has shut Excel down and set oExcel to Nothing.
                If Not oExcel Is Nothing Then oBooks.Close()

                ' The workbook's COM reference is released here. Excel itself is shut down by
                ' Kill_Excel after the Try, whether or not an error happened.
                Marshal.ReleaseComObject(oBooks)
                oBooks = Nothing

            Catch e3 As Exception
                ' bfMsgTwice limits this message box to one per run. It is reset at the start and
                ' end of CreateReport.
                If bfMsgTwice = False Then
                    bfMsgTwice = True
                    MsgBox("Unable to create Excel report " & "file " & sfReportExcelXLSX & ". Please check that this file is not in use.", vbExclamation, "Aspen Utilities Planner")
                End If
                Application.Msg("New Excel Report is not created.")
            End Try

            Call Kill_Excel(oExcel)
        End If

        ' The XML file is kept only when bYesHtmlXml is set. Otherwise it is deleted once the HTML
        ' exists, and delete errors are ignored.
        If bYesHtmlXml = False Then
            If File.Exists(sXMLFile) = True Then
                Try
                    If Not Equals(oXml, Nothing) Then
                        oXml.Close()
                        fsoXml = Nothing
                        oXml = Nothing
                    End If

                    File.Delete(sXMLFile)
                Catch ex As Exception

                End Try
            End If
        End If

        ' Here oExcel is the field writer again, because the local one is out of scope. The
        ' SpreadsheetML file is kept only when bYesExcelXml is set.
        If bYesExcelXml = False Then
            If File.Exists(sExcelFile) = True Then
                Try
                    If Not Equals(oExcel, Nothing) Then
                        oExcel.Close()
                        fsoExcel = Nothing
                        oExcel = Nothing
                    End If

                    File.Delete(sExcelFile)
                Catch ex As Exception

                End Try
            End If
        End If
        ' Clearing the flag and the worksheet variables leaves the shared state ready for the next
        ' call.
        bfMsgTwice = False
        Call DeletemCWorkSheetInfo()   ' Deleting global worksheet variables used in CreateApsenModel

    End Sub
End Class
