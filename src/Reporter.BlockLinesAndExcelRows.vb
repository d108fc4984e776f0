' Turns one simulation variable of a block into a CSV line and a labelled row, and writes the
' SpreadsheetML (Excel XML) markup for the report workbook. ParseBlockTableLine resolves a
' variable path on a block and builds a description with units, optional port label and value,
' then passes the label to CreateRow2New and WriteRow2B3. The Excel writers must run in document
' order: CreateExcelProcessingInstruction, CreateExcelStyles, then for each sheet
' CreateWorkSheetHeader, a CreateTableHeader variant and the CreateRow helpers. Every row helper
' writes its cells through CreateExcelCell. Class-level flags such as bYesCsvReport,
' bYesExcelReport and bYesUOMCol choose which outputs are written.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Partial Public Class Reporter
    ''' <summary>
    ''' str is the variable path relative to blk. sPortVar is appended after the description of
    ''' numeric values. indVec adds a "-n" suffix to the description. indGM and sGMVarA select a
    ''' port label for general-model blocks. A non-zero iShift indents the row label. A non-zero
    ''' iCon moves the value into the label.
    ''' </summary>
    Public Sub ParseBlockTableLine(ByRef blk As Object _
    , ByRef str As String _
    , ByRef sPortVar As String _
    , ByRef oFile As Object _
    , Optional indVec As Integer = -1 _
    , Optional indGM As Integer = 0 _
    , Optional sGMVarA As String = "" _
    , Optional iShift As Integer = 0 _
    , Optional iCon As Integer = 0)

        Dim vValue
        Dim sValue As String = ""
        Dim sUnit As String = ""
        Dim sDescr As String
        Dim dblValue As Double
        Dim iTempValue As Integer
        ' sHeader keeps "***" when the variable is active but its value is not a String, Double or
        ' Integer, so that text becomes the CSV line.
        Dim sHeader As String = "***"
        Dim sHeader2 As String = ""
        Dim sPrefix As String = ""

        ' The full path of the variable, used as the fourth Excel cell when variable paths are
        ' shown.
        Dim sVar As String = sPrefix + blk.GetPath + "." + str
        Dim sPrefixString As String = str + " : "

        Dim sBlockType As String = blk.TypeName
        ' Before the steam mass-flow row of a burner, a heading row "Atomization steam" is
        ' written. The T, P and vf rows after it are indented under it further down.
        If sBlockType = sBurner And str = "SteamIn(""SteamIn1"").F" Then
            Dim bActive As Boolean = False
            Try
                ' If resolve throws, bActive stays False and no heading is written.
                Dim oVar = blk.resolve(str)
                If oVar.IsActiveVariable Then bActive = True
            Catch ex As Exception
            End Try
            If bActive Then
                If bYesCsvReport Then
                    oFile.WriteLine("Atomization steam, ")
                End If
                Dim sStreamHeader As String = "Atomization steam"
                Dim sPortVartmp As String = ""
                Dim sAtomStream = sPortVartmp + sWS
                sUnit = sWS + sUnit
                If bYesExcelReport Then
                    ' Styles 14, 15, 16 and 14 are text, value, unit and text in
                    ' CreateExcelStyles.
                    CreateRow2New(sStreamHeader, sPortVartmp, sUnit, "", 14, 15, 16, 14, 3)
                End If
                WriteRow2B3(sStreamHeader, sAtomStream, sUnit, 0)
            End If
        End If
        Dim sPortValue As String = ""
        Dim bPortVarValueExists As Boolean = False
        If sBlockType = sGeneralModel Then
            ' For general-model blocks, sGMVarA is looked up in GeneralModelDictionary to find a
            ' variable whose value labels the port. That label is appended to the description in
            ' parentheses.
            If GeneralModelDictionary.ContainsKey(sGMVarA) Then
                Try
                    Dim oVarGM
                    Dim sGMVar = GeneralModelDictionary(sGMVarA)
                    ' Each "(*)" in the mapped path becomes indGM. For example,
                    ' SteamOutNotes("SteamOut(*)") with indGM 2 becomes SteamOutNotes("SteamOut2").
                    sGMVar = Replace(sGMVar, "(*)", indGM.ToString)
                    oVarGM = blk.resolve(sGMVar)
                    Dim gmPortValue As Object = oVarGM.value
                    If TypeOf (gmPortValue) Is String Then
                        sPortValue = oVarGM.value
                        If sPortValue = "" Then
                            ' An empty string value falls back to the name that
                            ' PortNameFromVarName derives from the mapped path.
                            sPortValue = PortNameFromVarName(sGMVar)
                        End If
                    End If
                    If TypeOf (gmPortValue) Is Double Then
                        sPortValue = FormatValue(oVarGM.value)
                    End If
                    ' This is set even when the value is neither a String nor a Double. sPortValue
                    ' then stays "", and the later checks append nothing.
                    bPortVarValueExists = True
                Catch ex As Exception
                    ' Any failure to resolve or read the mapped variable drops the port label
                    ' without stopping the row.
                    sPortValue = ""
                    bPortVarValueExists = False
                End Try
            End If
        End If
        ' Any exception from here on is reported in a message box, and the variable's lines are
        ' not written.
        Try
            Dim oVar = blk.resolve(str)

            ' Inactive variables write nothing to the CSV file, the sheet or WriteRow2B3.
            If oVar.IsActiveVariable Then
                vValue = oVar.value
                ' String values never get sPortVar. The CSV line is "description (unit), value",
                ' or just ", value" when the description is empty.
                If TypeOf (vValue) Is String Then
                    sValue = oVar.value
                    sDescr = oVar.description
                    If indVec >= 1 Then
                        sDescr = sDescr + "-" + indVec.ToString
                    End If
                    If sDescr <> "" Then
                        ' Commas become spaces because the CSV line joins its fields with ", ". A
                        ' comma inside the description would split it into extra columns.
                        sDescr = Replace(sDescr, ",", " ")
                    End If
                    If bPortVarValueExists And sPortValue <> "" Then
                        sDescr = sDescr + " (" + sPortValue + ")"
                    End If
                    Try
                        sUnit = CStr(oVar.Units("CurrentUnits"))
                    Catch ex As Exception
                        sUnit = ""
                    End Try
                    sHeader = ""
                    sHeader2 = ""
                    If sBlockType = sBurner And str = "SteamIn(""SteamIn1"").F" Then
                        sDescr = "Mass flow"
                    End If
                    If sDescr <> "" Then
                        sHeader = sDescr
                        sHeader2 = sDescr
                    End If
                    If sUnit = Nothing Then
                        sUnit = ""
                    End If
                    If bYesUOMCol = False Then
                        If sUnit <> "" Then
                            sHeader = sHeader + " (" + sUnit + ")"
                            sHeader2 = sHeader2 + " (" + sUnit + ")"
                        End If
                    End If
                    sHeader = sHeader + ", " + sValue
                End If
                If TypeOf (vValue) Is Double Then
                    sDescr = oVar.description
                    If sBlockType = sBurner And str = "SteamIn(""SteamIn1"").F" Then
                        sDescr = "Mass flow"
                    End If
                    If indVec >= 1 Then
                        sDescr = sDescr + "-" + indVec.ToString
                    End If
                    If sDescr <> "" Then
                        sDescr = Replace(sDescr, ",", " ")
                    End If
                    If bPortVarValueExists And sPortValue <> "" Then
                        sDescr = sDescr + " (" + sPortValue + ")"
                    End If
                    Try
                        sUnit = CStr(oVar.Units("CurrentUnits"))
                    Catch ex As Exception
                        sUnit = ""
                    End Try
                    Try
                        ' The value is read in the variable's current units first, so it matches
                        ' sUnit. If that call fails, the raw value is used.
                        dblValue = oVar.value("CurrentUnits")
                    Catch ex As Exception
                        dblValue = oVar.value
                    End Try
                    sValue = FormatValue(dblValue)
                    sHeader = sDescr
                    sHeader2 = sDescr
                    If sUnit = Nothing Then
                        sUnit = ""
                    End If
                    If bYesUOMCol = False Then
                        If sUnit <> "" Then
                            sHeader = sHeader + " (" + sUnit + ")"
                            sHeader2 = sHeader2 + " (" + sUnit + ")"
                        End If
                    End If
                    ' Example: description "Number of trays", no unit, sPortVar "Feed" and value 3
                    ' give the CSV line "Number of trays : Feed, 3" and the label "Number of trays
                    ' : Feed".
                    If sPortVar = "" Then
                        sHeader = sHeader + ", " + sValue
                    Else
                        sHeader = sHeader + " : " + sPortVar + ", " + sValue
                        sHeader2 = sHeader2 + " : " + sPortVar
                    End If
                End If
                If TypeOf (vValue) Is Integer Then
                    sDescr = oVar.description
                    If sBlockType = sBurner And str = "SteamIn(""SteamIn1"").F" Then
                        sDescr = "Mass flow"
                    End If
                    If indVec >= 1 Then
                        sDescr = sDescr + "-" + indVec.ToString
                    End If
                    If sDescr <> "" Then
                        sDescr = Replace(sDescr, ",", " ")
                    End If
                    If bPortVarValueExists And sPortValue <> "" Then
                        sDescr = sDescr + " (" + sPortValue + ")"
                    End If
                    Try
                        sUnit = CStr(oVar.Units("CurrentUnits"))
                    Catch ex As Exception
                        sUnit = ""
                    End Try
                    iTempValue = oVar.value
                    sValue = iTempValue.ToString
                    sHeader = sDescr
                    sHeader2 = sDescr
                    If sUnit = Nothing Then
                        sUnit = ""
                    End If
                    If bYesUOMCol = False Then
                        If sUnit <> "" Then
                            sHeader = sHeader + " (" + sUnit + ")"
                            sHeader2 = sHeader2 + " (" + sUnit + ")"
                        End If
                    End If
                    If sPortVar = "" Then
                        sHeader = sHeader + ", " + sValue
                    Else
                        sHeader = sHeader + " : " + sPortVar + ", " + sValue
                        sHeader2 = sHeader2 + " : " + sPortVar
                    End If
                End If
                If sUnit = Nothing Then
                    sUnit = ""
                End If
                ' For block types in sHeadersList, HeaderString may rewrite the label. The same
                ' text inside the CSV header is then replaced so both stay in step.
                If bYesHeadersTransform Then
                    Dim boolTransformHeader As Boolean
                    boolTransformHeader = sHeadersList.Contains(sBlockType)
                    Dim sNewHeader As String = ""
                    If boolTransformHeader Then
                        sNewHeader = HeaderString(str, sHeader2)
                        If sNewHeader <> sHeader2 Then
                            sHeader = Replace(sHeader, sHeader2, sNewHeader)
                            sHeader2 = sNewHeader
                        End If
                    End If
                End If
                ' The "str : " prefix is added after the transform, because HeaderString only acts
                ' on labels that contain exactly one colon.
                If bYesVariableName Then
                    sHeader = sPrefixString + sHeader
                    sHeader2 = sPrefixString + sHeader2
                End If
                If bYesCsvReport Then
                    ' With a separate unit column, the unit becomes the last CSV field instead of
                    ' a parenthesised part of the description.
                    If bYesUOMCol = True Then
                        sHeader = sHeader + ", " + sUnit
                    End If
                    oFile.WriteLine(sHeader)
                End If
                If iShift <> 0 Then
                    sHeader2 = "     " + sHeader2
                End If
                ' Example: label "Pressure (bar)" and value "5" become the label "Pressure (bar):
                ' 5" with an empty value column.
                If iCon <> 0 Then
                    sHeader2 = sHeader2 + ": " + sValue
                    sValue = ""
                End If
                ' Only WriteRow2B3 gets the padded value. The Excel cell gets the bare value, but
                ' both get the padded unit.
                Dim sValuePadded = sValue + sWS
                sUnit = sWS + sUnit
                ' The four steam-inlet variables of a burner are indented five spaces so they sit
                ' under the "Atomization steam" heading.
                If sBlockType = sBurner And (str = "SteamIn(""SteamIn1"").F" Or str = "SteamIn(""SteamIn1"").T" _
                        Or str = "SteamIn(""SteamIn1"").P" Or str = "SteamIn(""SteamIn1"").vf") Then
                    sHeader2 = "     " + sHeader2
                End If
                ' The Excel row is written only when no sheet-info object or bfClsYes mode is in
                ' use. WriteRow2B3 is called in every case.
                If bYesExcelReport And bfClsYes = False And mclsWorkSheetInfo Is Nothing Then CreateRow2New(sHeader2, sValue, sUnit, sVar, 14, 15, 16, 14, 3)
                WriteRow2B3(sHeader2, sValuePadded, sUnit, 0)

            End If
        Catch ex As Exception
            MsgBox("Unhandled exception: " & ex.Message + " " + str + " in function ParseBlockTableLine, BlockType: " & blk.TypeName)
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites a label of the form "description : stream" as a From/To line when str names an In(
    ''' or Out( port. Example: str containing "Out(" and sVariable "Mass flow (kg/s) : S1" give "
    ''' To S1 (kg/s)". The description text before the first "(" is dropped.
    ''' </summary>
    Function HeaderString(str As String, sVariable As String) As String
        HeaderString = ""
        Dim sVarSymbol As String = ":"
        Dim ind, ind1 As Integer
        ind = InStr(sVariable, sVarSymbol)
        ind1 = InStrRev(sVariable, sVarSymbol)
        ' InStr and InStrRev agree only when exactly one colon is present. Zero or several colons
        ' return the label unchanged.
        If (ind > 0) And (ind = ind1) Then
            Dim sPatternIn As String = "In("
            Dim sPatternOut As String = "Out("
            Dim sVar, sTrackName As String
            Dim lenV As Integer
            Dim indP1, indP2 As Integer
            indP1 = InStr(str, sPatternIn)
            indP2 = InStr(str, sPatternOut)
            If (indP1 = 0) And (indP2 = 0) Then
                HeaderString = sVariable
                GoTo 100
            End If
            Dim sPrefix As String = "    From"
            ' When str contains both patterns, "To" is used.
            If (indP2 > 0) Then
                sPrefix = "    To"
            End If
            sVar = ""
            sTrackName = ""
            Dim sStream = ""
            lenV = Len(sVariable)
            sStream = Right(sVariable, lenV - ind)
            sStream = Trim(sStream)
            sVar = Left(sVariable, ind - 1)
            sVar = Trim(sVar)
            Dim lenVar As Integer = Len(sVar)
            Dim sPattern As String = "("
            Dim indPat As Integer = InStr(sVar, sPattern)
            If indPat <> 0 Then
                ' The track name keeps its opening parenthesis and runs to the end of the text
                ' before the colon, so a unit such as "(kg/s)" ends up here.
                sTrackName = Right(sVar, lenVar - indPat + 1)
                sVar = Left(sVar, indPat - 1)
                sTrackName = Trim(sTrackName)
                sVar = Trim(sVar)
            End If
            HeaderString = sPrefix + " " + sStream + " " + sTrackName
        Else
            HeaderString = sVariable
            GoTo 100
        End If
100:
        Return HeaderString
    End Function
    ''' <summary>
    ''' Returns the text between the last "(" before "(*)" and the "(*)". Example:
    ''' SteamOutNotes("SteamOut(*)") gives "SteamOut with its leading quote. The result is "" when
    ''' there is no "(*)" or no "(" before it.
    ''' </summary>
    Function GetIndexString(sVarA As String) As String
        GetIndexString = ""
        Dim ind As Integer = sVarA.IndexOf("(*)")
        If ind <> -1 Then
            Dim sSub As String = Left(sVarA, ind)
            Dim sPattern As String = "("
            ' A start of -1 makes InStrRev search from the end of sSub.
            Dim indP = InStrRev(sSub, sPattern, -1)
            If indP = 0 Then
                GoTo 101
            End If
            Dim lenSub As Integer = Len(sSub)
            GetIndexString = Right(sSub, lenSub - indP)
            GetIndexString = Trim(GetIndexString)
        End If
101:
        Return GetIndexString
    End Function
    ''' <summary>
    ''' The time is read on every Get, so each read gives the moment of that call. The "M" format
    ''' gives the month-and-day pattern of the current culture.
    ''' </summary>
    ReadOnly Property GenerationTime() As String
        Get
            GenerationTime = ""
            Dim date1 As DateTime = DateTime.Now
            GenerationTime = "Generated at " + date1.ToString("HH:mm:ss") + " "
            GenerationTime = GenerationTime + "on " + date1.ToString("M") + ", " + date1.ToString("yyyy")
            Return GenerationTime
        End Get
    End Property
    ''' <summary>
    ''' Gets every block name from the Utilities library script and writes one five-line record per
    ''' block (name, short name, hierarchy, type and a blank line) when CSV output is on.
    ''' </summary>
    Sub GetAllBlocks(ByRef oFile As Object)
        Dim vBlocks
        vBlocks = oASF.InvokeLibraryScript("Utilities", "GetBlockNames")
        Dim blockType
        Dim sHierarchy As String
        Dim sShortName As String
        For Each block As Object In vBlocks
            ' Each name is resolved for its type even when CSV output is off. A name that fails to
            ' resolve throws out of the loop.
            blockType = oASF.resolve(block).TypeName
            sHierarchy = block
            sShortName = block
            ' The name is split at its last dot. For example, "H1.B2" gives hierarchy "H1" and
            ' block "B2". A name with no dot is placed under "Flowsheet".
            Dim ind As Integer = sHierarchy.LastIndexOf("."c)
            If ind = -1 Then
                sHierarchy = "Flowsheet"
                sShortName = block
            Else
                sHierarchy = sHierarchy.Remove(ind)
                sShortName = sShortName.Substring(ind + 1)
            End If
            If bYesCsvReport Then
                oFile.WriteLine("Full Block Name: " & block)
                oFile.WriteLine("Block: " + sShortName)
                oFile.WriteLine("Hierarchy: " + sHierarchy)
                oFile.WriteLine("Type: " & blockType)
                oFile.WriteLine()
            End If
        Next
    End Sub
    Sub CreateExcelProcessingInstruction()
        ' Writes the XML declaration and opens the Workbook root. The styles and worksheets are
        ' written inside this root.
        oExcel.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & "?>")
        oExcel.WriteLine("<ss:Workbook xmlns:ss=" & Chr(34) & "urn:schemas-microsoft-com:office:spreadsheet" & Chr(34) & ">")
    End Sub

    ''' <summary>
    ''' Writes the ss:Styles element with every style number the report uses: 2 sheet title, 11
    ''' column heading, 13 block line, 14 text, 15 value, 16 unit, 17 link and 1515 number with
    ''' decimals. Style 0 means no style and has no entry.
    ''' </summary>
    Sub CreateExcelStyles()
        oExcel.WriteLine(SL(1) & "<ss:Styles>")
        oExcel.WriteLine(SL(2) & "<ss:Style ss:ID=""2""><ss:Font ss:Bold=""1"" ss:Size=""14""/></ss:Style>")
        oExcel.WriteLine(SL(2) & "<ss:Style ss:ID=""11""><ss:Font ss:Bold=""1""/><ss:Interior ss:Color=""#D9D9D9"" ss:Pattern=""Solid""/></ss:Style>")
        oExcel.WriteLine(SL(2) & "<ss:Style ss:ID=""13""><ss:Font ss:Bold=""1""/></ss:Style>")
        oExcel.WriteLine(SL(2) & "<ss:Style ss:ID=""14""><ss:Alignment ss:Horizontal=""Left""/></ss:Style>")
        oExcel.WriteLine(SL(2) & "<ss:Style ss:ID=""15""><ss:Alignment ss:Horizontal=""Right""/><ss:NumberFormat ss:Format=""0""/></ss:Style>")
        oExcel.WriteLine(SL(2) & "<ss:Style ss:ID=""16""><ss:Alignment ss:Horizontal=""Left""/></ss:Style>")
        oExcel.WriteLine(SL(2) & "<ss:Style ss:ID=""17""><ss:Font ss:Color=""#0000FF"" ss:Underline=""Single""/></ss:Style>")
        oExcel.WriteLine(SL(2) & "<ss:Style ss:ID=""1515""><ss:Alignment ss:Horizontal=""Right""/><ss:NumberFormat ss:Format=""General""/></ss:Style>")
        oExcel.WriteLine(SL(1) & "</ss:Styles>")
    End Sub

    ''' <summary>
    ''' Opens ss:Worksheet. The caller opens the table and closes both the table and the sheet.
    ''' </summary>
    Sub CreateWorkSheetHeader(ByVal sName As String)
        oExcel.WriteLine(SL(1) & "<ss:Worksheet ss:Name=" & Chr(34) & sName & Chr(34) & ">")
    End Sub

    ''' <summary>
    ''' These wrappers take the column widths first and n last, and pass them on in the order
    ''' CreateTableHeader expects. They give 1, 4 and 6 columns.
    ''' </summary>
    Sub CreateTableHeader1(ByVal iW1 As Integer, ByVal n As Integer)
        CreateTableHeader(n, iW1)
    End Sub

    Sub CreateTableHeader2(ByVal iW1 As Integer, ByVal iW2 As Integer, ByVal iW3 As Integer, ByVal iW4 As Integer, ByVal n As Integer)
        CreateTableHeader(n, iW1, iW2, iW3, iW4)
    End Sub

    Sub CreateTableHeader4(ByVal iW1 As Integer, ByVal iW2 As Integer, ByVal iW3 As Integer, ByVal iW4 As Integer, ByVal iW5 As Integer, ByVal iW6 As Integer, ByVal n As Integer)
        CreateTableHeader(n, iW1, iW2, iW3, iW4, iW5, iW6)
    End Sub

    ''' <summary>
    ''' Opens ss:Table at indentation SL(n), with one ss:Column of each width.
    ''' </summary>
    Private Sub CreateTableHeader(ByVal n As Integer, ByVal ParamArray iWidths() As Integer)
        oExcel.WriteLine(SL(n) & "<ss:Table>")
        For Each iWidth As Integer In iWidths
            oExcel.WriteLine(SL(n + 1) & "<ss:Column ss:Width=" & Chr(34) & iWidth.ToString & Chr(34) & "/>")
        Next
    End Sub

    ''' <summary>
    ''' The plain rows carry one style on the ss:Row, the New rows one style per cell. n is the
    ''' indentation of the row in SL. The last text of a New row is the variable path, written only
    ''' when bfVariablePathYes is set.
    ''' </summary>
    Sub CreateRow1(ByVal s1 As String, ByVal iStyle As Integer, ByVal n As Integer)
        CreateExcelRow(n, iStyle, {s1}, {0}, 1)
    End Sub

    Sub CreateRow1New(ByVal s1 As String, ByVal iStyle As Integer, ByVal n As Integer)
        CreateExcelRow(n, 0, {s1}, {iStyle}, 1)
    End Sub

    ''' <summary>
    ''' A table-of-contents row: a link to cell A1 of the sheet named sSheetName.
    ''' </summary>
    Sub CreateRow1NewLink(ByVal sSheetName As String, ByVal iStyle As Integer, ByVal n As Integer)
        oExcel.WriteLine(SL(n) & "<ss:Row>")
        ' The sheet name is wrapped in single quotes in the reference, so names with spaces still
        ' resolve to that sheet.
        CreateExcelCell(sSheetName, iStyle, n + 1, " ss:HRef=" & Chr(34) & "#'" & sSheetName & "'!A1" & Chr(34))
        oExcel.WriteLine(SL(n) & "</ss:Row>")
    End Sub

    ''' <summary>
    ''' With iLink = 1 the row ends with the msCellValBack link to the table of contents.
    ''' </summary>
    Sub CreateRow2(ByVal s1 As String, ByVal s2 As String, ByVal s3 As String, ByVal iStyle As Integer, ByVal n As Integer, ByVal iLink As Integer)
        CreateExcelRow(n, iStyle, {s1, s2, s3}, {0, 0, 0}, 3, iLink = 1)
    End Sub

    Sub CreateRow2New(ByVal s1 As String, ByVal s2 As String, ByVal s3 As String, ByVal s4 As String,
                      ByVal iStyle1 As Integer, ByVal iStyle2 As Integer, ByVal iStyle3 As Integer, ByVal iStyle4 As Integer, ByVal n As Integer)
        ' The fourth cell, which carries the variable path from ParseBlockTableLine, is dropped
        ' unless bfVariablePathYes is set.
        CreateExcelRow(n, 0, {s1, s2, s3, s4}, {iStyle1, iStyle2, iStyle3, iStyle4}, If(bfVariablePathYes, 4, 3))
    End Sub

    ''' <summary>
    ''' One cell across the first three columns, for the line that names a block.
    ''' </summary>
    Sub CreateRow2ANew(ByVal s1 As String, ByVal iStyle As Integer, ByVal n As Integer)
        oExcel.WriteLine(SL(n) & "<ss:Row>")
        ' MergeAcross of 2 makes this cell span itself and the two columns to its right.
        CreateExcelCell(s1, iStyle, n + 1, " ss:MergeAcross=" & Chr(34) & "2" & Chr(34))
        oExcel.WriteLine(SL(n) & "</ss:Row>")
    End Sub

    Sub CreateRow4(ByVal s1 As String, ByVal s2 As String, ByVal s3 As String, ByVal s4 As String, ByVal s5 As String, ByVal s6 As String, ByVal iStyle As Integer, ByVal n As Integer)
        CreateExcelRow(n, iStyle, {s1, s2, s3, s4, s5, s6}, {0, 0, 0, 0, 0, 0}, 6)
    End Sub

    Sub CreateRow4New(ByVal s1 As String, ByVal s2 As String, ByVal s3 As String, ByVal s4 As String, ByVal s5 As String, ByVal s6 As String,
                      ByVal iStyle1 As Integer, ByVal iStyle2 As Integer, ByVal iStyle3 As Integer, ByVal iStyle4 As Integer, ByVal iStyle5 As Integer, ByVal iStyle6 As Integer, ByVal n As Integer)
        ' With bfVariablePathYes off, only the first five cells are written, and s6 is dropped.
        CreateExcelRow(n, 0, {s1, s2, s3, s4, s5, s6}, {iStyle1, iStyle2, iStyle3, iStyle4, iStyle5, iStyle6}, If(bfVariablePathYes, 6, 5))
    End Sub

    ''' <summary>
    ''' Only the first iCells entries of sCells and iStyles are written, and both arrays must hold
    ''' at least that many. A row style of 0 writes a bare ss:Row.
    ''' </summary>
    Private Sub CreateExcelRow(ByVal n As Integer, ByVal iRowStyle As Integer, ByVal sCells() As String, ByVal iStyles() As Integer, ByVal iCells As Integer, Optional ByVal bLinkBack As Boolean = False)
        If iRowStyle = 0 Then
            oExcel.WriteLine(SL(n) & "<ss:Row>")
        Else
            oExcel.WriteLine(SL(n) & "<ss:Row ss:StyleID=" & Chr(34) & iRowStyle.ToString & Chr(34) & ">")
        End If
        For i = 0 To iCells - 1
            CreateExcelCell(sCells(i), iStyles(i), n + 1)
        Next
        ' The link cell uses style 17 and msRef as its attributes, and is added after the data
        ' cells.
        If bLinkBack Then CreateExcelCell(msCellValBack, 17, n + 1, msRef)
        oExcel.WriteLine(SL(n) & "</ss:Row>")
    End Sub

    Private Sub CreateExcelCell(ByVal sText As String, ByVal iStyle As Integer, ByVal n As Integer, Optional ByVal sAttributes As String = "")
        ' The StyleID is appended after any attributes the caller passed, such as HRef or
        ' MergeAcross.
        If iStyle <> 0 Then sAttributes = sAttributes & " ss:StyleID=" & Chr(34) & iStyle.ToString & Chr(34)
        oExcel.WriteLine(SL(n) & "<ss:Cell" & sAttributes & ">")
        ' Every cell is written as String data, and the text is escaped so that characters like <
        ' and & cannot break the XML.
        oExcel.WriteLine(SL(n + 1) & "<ss:Data ss:Type=" & Chr(34) & "String" & Chr(34) & ">" & System.Security.SecurityElement.Escape(sText) & "</ss:Data>")
        oExcel.WriteLine(SL(n) & "</ss:Cell>")
    End Sub
End Class
