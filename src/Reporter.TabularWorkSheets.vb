' Builds one SpreadsheetML worksheet that lists the blocks of one type, one row each, with the
' values of their variables. CreateCWorkSheetInfo starts a CWorkSheetInfo in mclsWorkSheetInfo and
' sets bfClsYes; its blocks and variable names are then collected into it. GetWorkSheetData
' resolves each variable's description and units and each block's connected block and values.
' CreateWorkSheet sizes the columns and writes the XML through oExcel, and DeletemCWorkSheetInfo
' clears the info. Option Strict Off lets the late-bound calls on Object values (resolve,
' description, Units, ports) compile.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Public Class Reporter
    ''' <summary>
    ''' Needs mclsWorkSheetInfo filled by GetWorkSheetData. Rows are written in this order: title
    ''' and back link, a blank row, type, the "Block Information" caption with variable
    ''' descriptions, variable paths, column headers with units, then one row per block.
    ''' CreateWorkSheetHeader opens the worksheet, and this method closes both the table and the
    ''' worksheet.
    ''' </summary>
    Public Sub CreateWorkSheet()

        ' The starting minimums are the lengths of the captions "Name" (4), "Hierarchy" (9) and
        ' "From" (4), so a column is never narrower than its header.
        Dim LongestBlkName As Integer = 4
        Dim LongestHierarchyName As Integer = 9
        Dim LongestToFromName As Integer = 4
        Dim nblocks As Integer = mclsWorkSheetInfo.sListOfBlockVarNames.Count
        Dim ColWidths As New List(Of Integer)
        Dim BlkName As String
        Dim Len As Integer = 0
        Dim Every As Integer
        Dim idx As Integer
        For Each BlkName In mclsWorkSheetInfo.sListOfBlockNames
            Len = GetBlkNameFromFull(BlkName).Length
            If Len > LongestBlkName Then LongestBlkName = Len
        Next
        For Each BlkName In mclsWorkSheetInfo.sListOfHierarchyNames
            Len = BlkName.Length
            If Len > LongestHierarchyName Then LongestHierarchyName = Len
        Next
        For Each BlkName In mclsWorkSheetInfo.sListOfToFromBlockNames
            Len = BlkName.Length
            If Len > LongestToFromName Then LongestToFromName = Len
        Next
        ' Each variable column starts at the length of its description and is widened below if its
        ' unit text is longer.
        For Each BlkName In mclsWorkSheetInfo.sListOfBlockVarNames
            Len = BlkName.Length
            ColWidths.Add(Len)
        Next
        idx = 0
        Dim Len2 As Integer = 0
        ' Units are read by position against ColWidths; GetWorkSheetData adds one unit per
        ' description, so the indexes line up.
        For Each BlkName In mclsWorkSheetInfo.sListOfBlockVarCurUnits
            Len2 = BlkName.Length
            Len = ColWidths.Item(idx)
            If Len2 > Len Then ColWidths.Item(idx) = Len2
            idx = idx + 1
        Next
        Dim nCols As Integer = ColWidths.Count
        Len = 0
        Every = 7
        Dim SpaceAdd = 2
        Dim Widths As New List(Of Integer)
        Dim CellValues As New List(Of String)
        ' Characters plus two spare, times 7: a longest block name "Pump12" (6) gives (6 + 2) * 7
        ' = 56 for ss:Width.
        Widths.Add((LongestBlkName + SpaceAdd) * Every)
        Widths.Add((LongestHierarchyName + SpaceAdd) * Every)
        Widths.Add((LongestToFromName + SpaceAdd) * Every)
        For Each idx In ColWidths
            Widths.Add((idx + SpaceAdd) * Every)
        Next

        Dim nWidthCols As Integer = Widths.Count

        Dim XMLStyle As Integer = 2
        Dim Spacer As Integer = 2
        Dim LinkStyle As Integer = 0
        CreateWorkSheetHeader(mclsWorkSheetInfo.sWorkSheetName)
        oExcel.WriteLine(SL(Spacer) & "<ss:Table>")
        ' One ss:Column per width, in the order Name, Hierarchy, To/From, then each variable,
        ' matching the cell order of every row below.
        For Each idx In Widths
            oExcel.WriteLine(SL(Spacer + 1) & "<ss:Column ss:Width=" & Chr(34) & idx.ToString & Chr(34) & "/>")
        Next
        oExcel.WriteLine(SL(Spacer + 1) & "<ss:Row ss:StyleID=" & Chr(34) & XMLStyle.ToString & Chr(34) & ">")
        ' The sheet name spans columns A and B (index 1 plus one merged column).
        oExcel.WriteLine(SL(Spacer + 2) & "<ss:Cell ss:Index=" & Chr(34) & "1" & Chr(34) & " ss:MergeAcross=" & Chr(34) & "1" & Chr(34) & ">")
        oExcel.WriteLine(SL(Spacer + 3) & "<ss:Data ss:Type=" & Chr(34) & "String" & Chr(34) & ">" & mclsWorkSheetInfo.sWorkSheetName & "</ss:Data>")
        oExcel.WriteLine(SL(Spacer + 2) & "</ss:Cell>")

        LinkStyle = 17
        ' The back link starts at column D and merges across D to F. msRef is appended right after
        ' the style attribute's closing quote, so any text in it needs a leading space to stay a
        ' separate attribute.
        Dim Index_and_MergeAcross As String = " ss:Index=" & Chr(34) & "4" & Chr(34) & " ss:MergeAcross=" & Chr(34) & "2" & Chr(34) & " "
        oExcel.WriteLine(SL(Spacer + 2) & "<ss:Cell" & Index_and_MergeAcross & "ss:StyleID=" & Chr(34) & LinkStyle.ToString & Chr(34) & msRef & ">")
        oExcel.WriteLine(SL(Spacer + 3) & "<ss:Data ss:Type=" & Chr(34) & "String" & Chr(34) & ">" & msCellValBack & "</ss:Data>")
        oExcel.WriteLine(SL(Spacer + 2) & "</ss:Cell>")
        oExcel.WriteLine(SL(Spacer + 1) & "</ss:Row>")
        ' An empty row separates the title from the type row.
        oExcel.WriteLine(SL(Spacer + 1) & "<ss:Row>")
        oExcel.WriteLine(SL(Spacer + 1) & "</ss:Row>")

        XMLStyle = 13

        oExcel.WriteLine(SL(Spacer + 1) & "<ss:Row ss:StyleID=" & Chr(34) & XMLStyle.ToString & Chr(34) & ">")
        oExcel.WriteLine(SL(Spacer + 2) & "<ss:Cell ss:Index=" & Chr(34) & "1" & Chr(34) & " ss:MergeAcross=" & Chr(34) & "2" & Chr(34) & ">")
        oExcel.WriteLine(SL(Spacer + 3) & "<ss:Data ss:Type=" & Chr(34) & "String" & Chr(34) & ">Type: " & mclsWorkSheetInfo.sType & "</ss:Data>")
        oExcel.WriteLine(SL(Spacer + 2) & "</ss:Cell>")
        oExcel.WriteLine(SL(Spacer + 1) & "</ss:Row>")

        XMLStyle = 11
        oExcel.WriteLine(SL(Spacer + 1) & "<ss:Row>")
        ' The caption spans A to C, so the description cells that follow start at column D, above
        ' the first value column.
        oExcel.WriteLine(SL(Spacer + 2) & "<ss:Cell ss:Index=" & Chr(34) & "1" & Chr(34) & " ss:MergeAcross=" & Chr(34) & "2" & Chr(34) & " ss:StyleID=" & Chr(34) & XMLStyle.ToString & Chr(34) & ">")
        oExcel.WriteLine(SL(Spacer + 3) & "<ss:Data ss:Type=" & Chr(34) & "String" & Chr(34) & " >" & mclsWorkSheetInfo.sBlockInfoC & "</ss:Data>")
        oExcel.WriteLine(SL(Spacer + 2) & "</ss:Cell>")

        For Each BlkName In mclsWorkSheetInfo.sListOfBlockVarNames
            oExcel.WriteLine(SL(Spacer + 2) & "<ss:Cell ss:StyleID=" & Chr(34) & XMLStyle.ToString & Chr(34) & ">")
            oExcel.WriteLine(SL(Spacer + 3) & "<ss:Data ss:Type=" & Chr(34) & "String" & Chr(34) & " >" & System.Security.SecurityElement.Escape(BlkName) & "</ss:Data>")
            oExcel.WriteLine(SL(Spacer + 2) & "</ss:Cell>")
        Next
        oExcel.WriteLine(SL(Spacer + 1) & "</ss:Row>")
        Dim iHide As Integer = 1
        ' The row of original variable names is always written but hidden unless bfVariablePathYes
        ' is set.
        If bfVariablePathYes Then
            oExcel.WriteLine(SL(Spacer + 1) & "<ss:Row>")
        Else
            oExcel.WriteLine(SL(Spacer + 1) & "<ss:Row ss:Hidden=" & Chr(34) & CStr(iHide) & Chr(34) & ">")
        End If

        oExcel.WriteLine(SL(Spacer + 2) & "<ss:Cell ss:Index=" & Chr(34) & "1" & Chr(34) & " ss:MergeAcross=" & Chr(34) & "2" & Chr(34) & " ss:StyleID=" & Chr(34) & XMLStyle.ToString & Chr(34) & ">")
        oExcel.WriteLine(SL(Spacer + 3) & "<ss:Data ss:Type=" & Chr(34) & "String" & Chr(34) & " >" & mclsWorkSheetInfo.sVariablePath & "</ss:Data>")
        oExcel.WriteLine(SL(Spacer + 2) & "</ss:Cell>")

        For Each BlkName In mclsWorkSheetInfo.sListOfBlockVarNamesOrg
            oExcel.WriteLine(SL(Spacer + 2) & "<ss:Cell ss:StyleID=" & Chr(34) & XMLStyle.ToString & Chr(34) & ">")
            oExcel.WriteLine(SL(Spacer + 3) & "<ss:Data ss:Type=" & Chr(34) & "String" & Chr(34) & " >" & BlkName & "</ss:Data>")
            oExcel.WriteLine(SL(Spacer + 2) & "</ss:Cell>")
        Next
        oExcel.WriteLine(SL(Spacer + 1) & "</ss:Row>")


        oExcel.WriteLine(SL(Spacer + 1) & "<ss:Row>")

        ' Header captions for the three fixed columns; the third is "To" or "From" depending on
        ' bfToFalseFromTrue, followed by each variable's current unit.
        CellValues.Add(mclsWorkSheetInfo.sNameC)
        CellValues.Add(mclsWorkSheetInfo.sHierarchyC)
        If Not mclsWorkSheetInfo.bfToFalseFromTrue Then
            CellValues.Add(mclsWorkSheetInfo.sToC)
        Else
            CellValues.Add(mclsWorkSheetInfo.sFromC)
        End If
        For Each BlkName In mclsWorkSheetInfo.sListOfBlockVarCurUnits
            CellValues.Add(BlkName)
        Next

        For Each BlkName In CellValues
            oExcel.WriteLine(SL(Spacer + 2) & "<ss:Cell ss:StyleID=" & Chr(34) & XMLStyle.ToString & Chr(34) & ">")
            oExcel.WriteLine(SL(Spacer + 3) & "<ss:Data ss:Type=" & Chr(34) & "String" & Chr(34) & " >" & System.Security.SecurityElement.Escape(BlkName) & "</ss:Data>")
            oExcel.WriteLine(SL(Spacer + 2) & "</ss:Cell>")
        Next
        oExcel.WriteLine(SL(Spacer + 1) & "</ss:Row>")
        XMLStyle = 14

        Dim XMLStyleInt As Integer = 15
        Dim Valstr As String = ""
        Dim BlkNameRoot As String = ""
        Dim intVale As Integer = 0
        Dim douVal As Double = 0
        Dim Stringin As String = ""
        Dim blkvar As String = ""
        ' idx walks sListOfBlockNames, sListOfHierarchyNames and sListOfToFromBlockNames together,
        ' so the last two need at least as many entries as there are blocks.
        idx = 0
        For Each BlkName In mclsWorkSheetInfo.sListOfBlockNames
            BlkNameRoot = GetBlkNameFromFull(BlkName)
            oExcel.WriteLine(SL(Spacer + 1) & "<ss:Row>")
            oExcel.WriteLine(SL(Spacer + 2) & "<ss:Cell ss:StyleID=" & Chr(34) & XMLStyle.ToString & Chr(34) & ">")
            oExcel.WriteLine(SL(Spacer + 3) & "<ss:Data ss:Type=" & Chr(34) & "String" & Chr(34) & " >" & System.Security.SecurityElement.Escape(BlkNameRoot) & "</ss:Data>")
            oExcel.WriteLine(SL(Spacer + 2) & "</ss:Cell>")
            oExcel.WriteLine(SL(Spacer + 2) & "<ss:Cell ss:StyleID=" & Chr(34) & XMLStyle.ToString & Chr(34) & ">")
            oExcel.WriteLine(SL(Spacer + 3) & "<ss:Data ss:Type=" & Chr(34) & "String" & Chr(34) & " >" & System.Security.SecurityElement.Escape(mclsWorkSheetInfo.sListOfHierarchyNames(idx)) & "</ss:Data>")
            oExcel.WriteLine(SL(Spacer + 2) & "</ss:Cell>")
            oExcel.WriteLine(SL(Spacer + 2) & "<ss:Cell ss:StyleID=" & Chr(34) & XMLStyle.ToString & Chr(34) & ">")
            oExcel.WriteLine(SL(Spacer + 3) & "<ss:Data ss:Type=" & Chr(34) & "String" & Chr(34) & " >" & System.Security.SecurityElement.Escape(mclsWorkSheetInfo.sListOfToFromBlockNames(idx)) & "</ss:Data>")
            oExcel.WriteLine(SL(Spacer + 2) & "</ss:Cell>")
            Dim sListOfBlkVarVals As New List(Of String)
            ' Looked up by full block name, the key GetWorkSheetData stores; a block with no entry
            ' throws here.
            sListOfBlkVarVals = mclsWorkSheetInfo.BlockNameVarValueDictionary.Item(BlkName)
            For Each Valstr In sListOfBlkVarVals
                ' Parsing uses the current culture. Its group separators are then dropped and its
                ' decimal separator becomes a period, so "1,5" where the comma is the decimal
                ' separator is written as 1.5, and "1,234" where it groups thousands as 1234. NaN
                ' and infinity are written as text.
                If (Integer.TryParse(Valstr, intVale) Or Double.TryParse(Valstr, douVal)) AndAlso Not (Double.IsNaN(douVal) OrElse Double.IsInfinity(douVal)) Then
                    Stringin = VB.Replace(VB.Replace(Valstr, Globalization.NumberFormatInfo.CurrentInfo.NumberGroupSeparator, ""), Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator, ".")
                    ' Numbers with decimals get style 1515 and whole numbers style 15: "2.5" gives
                    ' 1515, and both "3" and "3.0" give 15.
                    If IsDoubleInt(Stringin) Then
                        Dim XMLStyleDouble As Integer = 1515
                        oExcel.WriteLine(SL(Spacer + 1) & "<ss:Cell ss:StyleID=" & Chr(34) & XMLStyleDouble.ToString & Chr(34) & ">")
                    Else
                        oExcel.WriteLine(SL(Spacer + 2) & "<ss:Cell ss:StyleID=" & Chr(34) & XMLStyleInt.ToString & Chr(34) & ">")
                    End If

                    oExcel.WriteLine(SL(Spacer + 2) & "<ss:Data ss:Type=" & Chr(34) & "Number" & Chr(34) & ">" & Stringin & "</ss:Data>")
                    oExcel.WriteLine(SL(Spacer + 2) & "</ss:Cell>")
                Else
                    ' Values that reached the numeric branch were parsed as numbers, so only text
                    ' needs escaping.
                    Stringin = System.Security.SecurityElement.Escape(Valstr)
                    ' Text values share style 14 with the name, hierarchy and To/From cells.
                    oExcel.WriteLine(SL(Spacer + 2) & "<ss:Cell ss:StyleID=" & Chr(34) & XMLStyle.ToString & Chr(34) & ">")
                    oExcel.WriteLine(SL(Spacer + 2) & "<ss:Data ss:Type=" & Chr(34) & "String" & Chr(34) & ">" & Stringin & "</ss:Data>")
                    oExcel.WriteLine(SL(Spacer + 2) & "</ss:Cell>")
                End If
            Next
            oExcel.WriteLine(SL(Spacer + 1) & "</ss:Row>")
            idx += 1
            sListOfBlkVarVals = Nothing
        Next
        ' Closes the table and the worksheet opened by CreateWorkSheetHeader.
        oExcel.WriteLine(SL(Spacer) & "</ss:Table>")
        oExcel.WriteLine(SL(1) & "</ss:Worksheet>")
        ColWidths = Nothing
        Widths = Nothing
        CellValues = Nothing
    End Sub

    ''' <summary>
    ''' Drops the worksheet info, so the next sheet is written row by row again.
    ''' </summary>
    Public Sub DeletemCWorkSheetInfo()
        mclsWorkSheetInfo = Nothing
        bfClsYes = False
    End Sub

    ''' <summary>
    ''' Starts the info of a supply or demand sheet, one row per block of type sCase. Its blocks
    ''' are then collected by GetParseCategoryBlocks3 instead of being written row by row.
    ''' </summary>
    Public Sub CreateCWorkSheetInfo(ByVal sWorkSheetName As String, ByVal bfToFalseFromTrue As Boolean, ByVal sCase As String)
        ' A new info object replaces any earlier one, so blocks collected for a previous sheet are
        ' dropped.
        mclsWorkSheetInfo = New CWorkSheetInfo
        mclsWorkSheetInfo.sWorkSheetName = sWorkSheetName
        mclsWorkSheetInfo.bfToFalseFromTrue = bfToFalseFromTrue
        mclsWorkSheetInfo.sCase = sCase
        bfClsYes = True
    End Sub

    ''' <summary>
    ''' Fills what CreateWorkSheet reads beside the collected blocks: the description and current
    ''' unit of each variable, read on the first block; for each block, the block at the other end
    ''' of its stream (To for a supply, From for a demand); and each block's values.
    ''' </summary>
    Public Sub GetWorkSheetData()
        Dim oVar As Object
        ' These calls run before the stream loop below, which reads
        ' FullStremNameToStreamObjDictionary.
        AllFullStreamNames = GetAllSFullStreamNames()
        Call GetAllFullStreamNamesAndStreamObjDictionary()
        With mclsWorkSheetInfo
            For Each sName As String In .sListOfBlockVarNamesOrg
                ' Descriptions and units come from the first block only, so every block is assumed
                ' to share them; with variable names but no blocks, item 0 throws.
                oVar = .oListOfBlocks(0).resolve(sName)
                .sListOfBlockVarNames.Add(oVar.description)
                .sListOfBlockVarCurUnits.Add(oVar.Units("CurrentUnits"))
            Next
            For idx = 0 To .oListOfBlocks.Count - 1
                Dim oBlock As Object = .oListOfBlocks(idx)
                Dim sBlockName As String = .sListOfBlockNames(idx)
                ' The hierarchy is the full name up to its last dot: "Plant.Area1.Pump" gives
                ' "Plant.Area1", and a name with no dot gives "" through Math.Max.
                Dim sHier As String = sBlockName.Substring(0, Math.Max(sBlockName.LastIndexOf("."c), 0))
                Dim sToFrom As String = ""
                ' A supply feeds the input end of its stream, a demand is fed by the output end.
                For Each oStreamPair As KeyValuePair(Of String, Object) In FullStremNameToStreamObjDictionary
                    Dim oStream As Object = oStreamPair.Value
                    If oStream Is Nothing Then Continue For
                    ' With bfToFalseFromTrue set, the stream's output port is checked, that is, a
                    ' stream feeding this block; otherwise its input port, a stream this block
                    ' feeds. Unconnected ends count as no match.
                    Dim oEnd As Object = If(.bfToFalseFromTrue, If(oStream.OutputConnected, oStream.OutputBlockPort, Nothing), If(oStream.InputConnected, oStream.InputBlockPort, Nothing))
                    If Not oEnd Is Nothing AndAlso oEnd.Parent.GetPath = sBlockName Then
                        ' The first matching stream in dictionary order wins, and a block with no
                        ' match keeps "".
                        sToFrom = GetPortName(oStreamPair.Key, sBlockName, sHier)
                        Exit For
                    End If
                Next
                ' One entry per block in every case, keeping this list aligned with
                ' sListOfBlockNames.
                .sListOfToFromBlockNames.Add(sToFrom)

                Dim sValues As New List(Of String)
                For Each sName As String In .sListOfBlockVarNamesOrg
                    ' Doubles go through FormatValue and any other value through CStr, so every
                    ' stored value is text for CreateWorkSheet to classify as number or string.
                    Dim vValue As Object = oBlock.resolve(sName).value("CurrentUnits")
                    If TypeOf vValue Is Double Then
                        sValues.Add(FormatValue(vValue))
                    Else
                        sValues.Add(CStr(vValue))
                    End If
                Next
                ' Keyed by full block name; a repeated name makes Dictionary.Add throw.
                .BlockNameVarValueDictionary.Add(sBlockName, sValues)
            Next
        End With
    End Sub

    ''' <summary>
    ''' The block's own name, after the last dot of its full name.
    ''' </summary>
    Function GetBlkNameFromFull(ByVal sFullName As String) As String
        ' No dot gives LastIndexOf -1, so the whole name is returned; "A.B.Pump" gives "Pump", and
        ' a trailing dot gives "".
        Return sFullName.Substring(sFullName.LastIndexOf("."c) + 1)
    End Function

    ''' <summary>
    ''' True for a number with decimals, False for a whole number. The text uses "." as separator.
    ''' </summary>
    Function IsDoubleInt(ByVal sValue As String) As Boolean
        Dim dValue As Double
        ' Parses with the invariant culture; text that does not parse returns False, as a whole
        ' number does.
        Return Double.TryParse(sValue, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dValue) AndAlso dValue <> Math.Truncate(dValue)
    End Function

    ''' <summary>
    ''' Per-sheet state shared by the methods above. The block lists and the value dictionary are
    ''' matched by position or by full name, and the three variable lists are matched by position.
    ''' </summary>
    Public Class CWorkSheetInfo
        Public sCase As String = ""
        Public sWorkSheetName As String = ""
        Public sType As String = ""
        ''' <summary>
        ''' Caption texts default to the English header labels written by CreateWorkSheet.
        ''' </summary>
        Public sBlockInfoC As String = "Block Information"
        Public sNameC As String = "Name"
        Public sHierarchyC As String = "Hierarchy"
        Public sToC As String = "To"
        Public sFromC As String = "From"
        Public sVariablePath As String = "Variable Path"
        ''' <summary>
        ''' False for a supply sheet (To column), True for a demand sheet (From column).
        ''' </summary>
        Public bfToFalseFromTrue As Boolean = False
        Public oListOfBlocks As New List(Of Object)
        Public sListOfBlockNames As New List(Of String)
        Public sListOfHierarchyNames As New List(Of String)
        Public sListOfToFromBlockNames As New List(Of String)
        ''' <summary>
        ''' Variable names as passed to resolve, written to the hidden path row;
        ''' sListOfBlockVarNames holds their descriptions in the same order.
        ''' </summary>
        Public sListOfBlockVarNamesOrg As New List(Of String)
        Public sListOfBlockVarNames As New List(Of String)
        Public sListOfBlockVarCurUnits As New List(Of String)
        Public BlockNameVarValueDictionary As New Dictionary(Of String, List(Of String))
    End Class
End Class
