' Turns one variable of a simulation block into a report row. The row is written as a
' comma-separated line to oFile, as an Excel row and through WriteRow4, depending on the report
' flags. ParseBlockTableLine1 is called once per variable, and its static last-type and last-name
' values carry over between calls, so repeated block type and name cells are left blank and the
' table reads as grouped. Burner variables indexed by "(*)" are expanded here and passed to the
' burner summary routines, and GetFixed decides which entries are included. GetFixed and
' GetEffMethodConstant are small queries on a resolved variable that return False and show a
' message box when resolution fails.
Partial Public Class Reporter

#Region "testReports"

    ''' <summary>
    ''' Builds the row for variable sVar of blk. Columns one and two carry the block type and path
    ''' only when they differ from the previous call, and the third carries the description with
    ''' optional units and variable name; the value follows, then a units column when bYesUOMCol is
    ''' set. indVec adds a "-n" suffix to the description, indGM fills the "(*)" of a General Model
    ''' port name, iExt or iInd adds an Extraction or Induction prefix, iShift indents the
    ''' description and iCon folds the value into it.
    ''' </summary>
    Sub ParseBlockTableLine1(ByRef blk As Object, ByRef sblkType As String, ByRef sblkName As String, ByRef sVar As String, ByRef oFile As Object, Optional indVec As Integer = -1, Optional indGM As Integer = 0, Optional sGMVarA As String = "", Optional iShift As Integer = 0, Optional iExt As Integer = 0, Optional iInd As Integer = 0, Optional iCon As Integer = 0)
        'AUP parse by block, writes block info in one line of table
        'for GM variables, special treatment, ports and block variables shifted
        Dim sTableLine As String = "***"
        ' Static, so the previous type and path survive between calls on the same Reporter. For
        ' example, rows for X.a then X.b give "Type, X, ..." then ", , ...".
        Static sblkTypeOld As String = ""
        Static sblkNameOld As String = ""
        Dim sFirstColumn_Out As String = ""
        Dim sSecondColumn_Out As String = ""
        Dim sThirdColumn_Out As String = ""
        ' The full block path builds the path.variable value passed to CreateRow4New. It also
        ' replaces the caller's sblkName through ByRef and is copied into msblkName.
        Dim sBlkPath As String = blk.GetPath
        sThirdColumn_Out = sBlkPath + "." + sVar
        sblkName = sBlkPath
        msblkName = sblkName
        If sblkTypeOld <> sblkType Then
            sblkTypeOld = sblkType
            sFirstColumn_Out = sblkType
        Else
            sFirstColumn_Out = ""
        End If
        If sblkNameOld <> sblkName Then
            sblkNameOld = sblkName
            sSecondColumn_Out = sblkName
        Else
            sSecondColumn_Out = ""
        End If
        Dim sVarValue As String = ""
        Dim blnGeneralModelVariableisConnected As Boolean = False
        ' General Model blocks map sGMVarA through GeneralModelDictionary to a port variable whose
        ' value names what is connected. If the key is absent or resolving fails, nothing is
        ' appended to the description later.
        If sblkType = sGeneralModel Then
            If GeneralModelDictionary.ContainsKey(sGMVarA) Then
                Try
                    Dim sGMVar As String
                    sGMVar = GeneralModelDictionary(sGMVarA)
                    ' "(*)" becomes the port index, e.g. indGM = 2 turns SteamInNotes("SteamIn(*)")
                    ' into SteamInNotes("SteamIn2").
                    sGMVar = Replace(sGMVar, "(*)", indGM.ToString)
                    Dim port As Object = blk.resolve(sGMVar)
                    If TypeOf port.value Is String Then
                        sVarValue = port.value
                        ' An empty string value falls back to a name derived from the port
                        ' variable name by PortNameFromVarName.
                        If sVarValue = "" Then
                            sVarValue = PortNameFromVarName(sGMVar)
                        End If
                    End If
                    If TypeOf port.value Is Double Then
                        sVarValue = FormatValue(port.value)
                    End If
                    ' Set only when resolve succeeded; the generic branch then appends sVarValue
                    ' in parentheses, but only if it is non-empty.
                    blnGeneralModelVariableisConnected = True
                Catch ex As Exception
                    sVarValue = ""
                    blnGeneralModelVariableisConnected = False
                End Try
            End If
        End If

        ' These three indexed Burner variables are not printed as single rows here. They are
        ' expanded per group, per burner or per fuel and summarised by dedicated routines.
        If sblkType = "Burner" And (sVar = "BurnersinGroup(*)" Or sVar = "BurnerOn(*)" Or sVar = "FuelToBurners(*)") Then
            Try
                If sVar = "BurnersinGroup(*)" Then
                    Dim sNBurnerGroups As String = "nBurnerGroups"
                    ' The count comes from the block itself. For nBurnerGroups = 3, the loop
                    ' checks BurnersinGroup(1) to BurnersinGroup(3) and passes only the fixed
                    ' ones, with their index, to the summary routine.
                    Dim nBurnerGroups As Integer = blk.resolve(sNBurnerGroups).value
                    Dim sv As String
                    For i = 1 To nBurnerGroups
                        sv = sVar.Replace("*", i.ToString)
                        If GetFixed(blk, sv) = True Then
                            ParseBurnersinGroupTableLineSum(sFirstColumn_Out, sSecondColumn_Out, blk, sv, i, oFile)
                        End If
                    Next
                End If
                If sVar = "BurnerOn(*)" Then
                    Dim sNBurners As String = "nBurners"
                    ' Same pattern per burner, bounded by the block's nBurners value; a count
                    ' below 1 runs no iterations.
                    Dim nBurners As Integer = blk.resolve(sNBurners).value
                    Dim sv As String
                    For i = 1 To nBurners
                        sv = sVar.Replace("*", i.ToString)
                        If GetFixed(blk, sv) = True Then
                            ParseBurnerOnTableLineSum(sFirstColumn_Out, sSecondColumn_Out, blk, sv, i, oFile)
                        End If
                    Next
                End If
                If sVar = "FuelToBurners(*)" Then
                    Dim SetFuelIn As String = "SetFuelIn"
                    Dim SetFuelInPort = blk.resolve(SetFuelIn)
                    'list of names of fuels from SetFuelIn
                    Dim FuelNames As New List(Of String)
                    ' SetFuelIn is iterated as a collection of fuel names, which become the quoted
                    ' indices of FuelToBurners.
                    For Each fuel In SetFuelInPort.value
                        FuelNames.Add(fuel)
                    Next
                    'query  for each burnerfuel(pu) changes the variable and returns dictionary SVar and name BurnerPortFromName
                    Dim svar1 As String
                    Dim BurnerPortFromName As New Dictionary(Of String, String)
                    For Each FuelName In FuelNames
                        ' Chr(34) wraps the name in double quotes, so fuel Gas gives
                        ' FuelToBurners("Gas"). Only fixed entries are kept, keyed by that
                        ' variable name, and a repeated fuel name makes Add throw into the outer
                        ' handler.
                        svar1 = sVar.Replace("*", Chr(34) + FuelName + Chr(34))
                        If GetFixed(blk, svar1) Then
                            BurnerPortFromName.Add(svar1, FuelName)
                        End If
                    Next
                    'query
                    Dim PortFromBurnerNumbers As New Dictionary(Of String, List(Of Integer))
                    'dictionary for var and list of numbers
                    Dim allBurnerNumbers As New List(Of Integer)
                    ' Each kept entry's value is read as a list of burner numbers. The per-fuel
                    ' list is sorted, and every number is also pooled into allBurnerNumbers,
                    ' duplicates included.
                    For Each sv1 As String In BurnerPortFromName.Keys
                        Dim BurnerFuelIn = blk.resolve(sv1)
                        Dim l As New List(Of Integer)
                        For Each nBurner In BurnerFuelIn.value
                            l.Add(nBurner)
                            allBurnerNumbers.Add(nBurner)
                        Next
                        l.Sort()
                        PortFromBurnerNumbers.Add(sv1, l)
                    Next

                    ' List of numbers in sorted allBurnerNumbers
                    allBurnerNumbers.Sort()
                    ' Sorting, then keeping a number only when it differs from the previous one,
                    ' yields the distinct burner numbers in ascending order; an empty pool leaves
                    ' the list empty.
                    Dim distinctBurnerNumbers As New List(Of Integer)
                    Dim lastBurnerNumber As Integer = 0
                    For i = 0 To allBurnerNumbers.Count - 1
                        If i = 0 Then
                            lastBurnerNumber = allBurnerNumbers(0)
                            distinctBurnerNumbers.Add(lastBurnerNumber)
                        Else
                            If Not lastBurnerNumber = allBurnerNumbers(i) Then
                                lastBurnerNumber = allBurnerNumbers(i)
                                distinctBurnerNumbers.Add(lastBurnerNumber)
                            End If
                        End If
                    Next

                    'assign for each number all fuel names (2nd column) that contains this number
                    Dim sVar4 As String = ""
                    Dim name4 As String = ""
                    Dim keyvalue As KeyValuePair(Of String, List(Of Integer)) = Nothing
                    Dim FuelNamesFromBurnerNumber As New Dictionary(Of Integer, List(Of String))
                    ' Inverts fuel-to-burners into burner-to-fuels. Example: Gas {3,1} and Oil
                    ' {1,2} give pool 1,1,2,3, distinct 1,2,3, and the map 1->Gas,Oil, 2->Oil,
                    ' 3->Gas. Every distinct number came from some fuel's list, so each one gets
                    ' an entry.
                    For Each num In distinctBurnerNumbers
                        Dim l As New List(Of String)
                        For Each keyvalue In PortFromBurnerNumbers
                            sVar4 = keyvalue.Key
                            name4 = BurnerPortFromName(sVar4)
                            If keyvalue.Value.Contains(num) Then
                                l.Add(name4)
                            End If
                        Next
                        If l.Count > 0 Then
                            FuelNamesFromBurnerNumber.Add(num, l)
                        End If
                    Next
                    ' The summary routine receives the block columns, the burner-to-fuel map and
                    ' the full fuel list; the variable name is passed empty.
                    ParseFuelToBurnersTableLineSum(sFirstColumn_Out, sSecondColumn_Out, blk, "", FuelNamesFromBurnerNumber, FuelNames, oFile)
                End If
            Catch ex As Exception
                ' Any failure in the burner expansion is shown in a message box and the method
                ' returns without writing a row for this variable.
                MsgBox("Unhandled exception: " + ex.Message + " In function ParseBlockTableLine1 " + sVar + " " + blk.Name + " " + blk.TypeName)
            End Try
        Else

            Dim VarValue As Object
            Dim sValue_Out As String = ""
            Dim dblVarValue As Double
            Dim intVarValue As Integer
            Dim sVar_Description As String = ""
            Dim sVar_Units As String = ""
            Dim sThirdColumn_Out_VarDesc As String = ""

            Try
                ' A resolution failure jumps to the outer handler, so no row is written for a
                ' variable the block does not have.
                Dim s As Object = blk.resolve(sVar)

                Try
                    sVar_Description = s.description
                    ' The prefixes apply only when exactly one of iExt and iInd is positive; if
                    ' both are, neither is added.
                    If iExt > 0 And iInd = 0 Then
                        sVar_Description = "Extraction " + sVar_Description
                    End If
                    If iInd > 0 And iExt = 0 Then
                        sVar_Description = "Induction " + sVar_Description
                    End If
                    If indVec >= 1 Then sVar_Description &= "-" + indVec.ToString
                    If sVar_Description <> "" Then
                        ' Commas become spaces because the description is a field of the
                        ' comma-separated line.
                        sVar_Description = Replace(sVar_Description, ",", " ")
                    End If

                Catch
                    sVar_Description = ""
                End Try
                If blnGeneralModelVariableisConnected = True And sVarValue <> "" Then
                    sVar_Description = sVar_Description + " (" + sVarValue + ")"

                End If
                Try
                    sVar_Units = s.Units("CurrentUnits")
                Catch
                    sVar_Units = ""
                End Try
                Try
                    ' Asks for the value in the current display units; if that call fails, the raw
                    ' value is used instead.
                    VarValue = s.value("CurrentUnits")
                Catch ex As Exception
                    VarValue = s.value
                End Try
                ' Only String, Double, Integer and Boolean values are formatted; any other type
                ' leaves the value cell empty.
                If TypeOf VarValue Is String Then
                    sValue_Out = CStr(VarValue)
                End If
                If TypeOf VarValue Is Double Then
                    dblVarValue = CDbl(VarValue)
                    sValue_Out = FormatValue(dblVarValue)
                End If
                If TypeOf VarValue Is Integer Then
                    intVarValue = CInt(VarValue)
                    sValue_Out = intVarValue.ToString
                End If
                If TypeOf VarValue Is Boolean Then
                    If CBool(VarValue) Then
                        sValue_Out = "True"
                    Else
                        sValue_Out = "False"
                    End If
                End If

                Dim sThirdColumn_Out_VarName As String = ""
                sThirdColumn_Out_VarDesc = ""

                sThirdColumn_Out_VarName = sVar + " : "

                If sVar_Description <> "" Then
                    sThirdColumn_Out_VarDesc = sVar_Description

                End If
                ' Units join the description only when there is no separate units column, so they
                ' are not shown twice.
                If sVar_Units <> "" AndAlso bYesUOMCol = False Then
                    sThirdColumn_Out_VarDesc = sThirdColumn_Out_VarDesc + " (" + sVar_Units + ")"

                End If

                If bYesVariableName = True Then
                    sThirdColumn_Out_VarDesc = sThirdColumn_Out_VarName + sThirdColumn_Out_VarDesc
                End If

                ' In Visual Basic a string compares equal to Nothing also when it is empty, so
                ' this turns a null units value into an empty string before concatenation.
                If sVar_Units = Nothing Then
                    sVar_Units = ""
                End If

                ' With the units column the line has five fields, otherwise four.
                If bYesUOMCol = True Then
                    sTableLine = sFirstColumn_Out + ", " + sSecondColumn_Out + ", " + sThirdColumn_Out_VarDesc + ", " + sValue_Out + ", " + sVar_Units
                Else 'bYesUOMCol = False 'UOM in the same column with Values
                    sTableLine = sFirstColumn_Out + ", " + sSecondColumn_Out + ", " + sThirdColumn_Out_VarDesc + ", " + sValue_Out
                End If

                ' The CSV line is built before the indentation and value folding below, so iShift
                ' and iCon affect only the Excel and worksheet rows.
                If bYesCsvReport Then
                    'write the line to the file
                    oFile.WriteLine(sTableLine)

                End If

                ' Add extra spaces in dcsvt.Extra_Text (sblkType) in case of special printout of block table
                If iShift <> 0 Then
                    sThirdColumn_Out_VarDesc = "     " + sThirdColumn_Out_VarDesc
                End If
                ' With iCon, the value moves into the description after a colon and the value cell
                ' is emptied. For example, the description becomes "Flow: 12.5" with a blank value
                ' column.
                If iCon <> 0 Then
                    sThirdColumn_Out_VarDesc = sThirdColumn_Out_VarDesc + ": " + sValue_Out
                    sValue_Out = ""
                End If

                ' write into the excel sheet for this block
                Dim sValuePadded = sValue_Out + sWS
                sVar_Units = sWS + sVar_Units
                If bYesExcelReport Then
                    'add a headline: type, name, var name, value, unit, path Or do it at the beginning
                    Dim intBlueNoFill2, intOrangeNoFill5, intPinkNoFill4, intGreenNoFill6,
                    intTanNoFill1, intGrayNoFill3 As Integer
                    ' These numbers, with the trailing 3, are only passed positionally to
                    ' CreateRow4New.
                    intBlueNoFill2 = 14
                    intOrangeNoFill5 = 14
                    intPinkNoFill4 = 14
                    intGreenNoFill6 = 15
                    intTanNoFill1 = 16
                    intGrayNoFill3 = 14
                    CreateRow4New(sFirstColumn_Out, sSecondColumn_Out, sThirdColumn_Out_VarDesc, sValue_Out, sVar_Units, sThirdColumn_Out, intBlueNoFill2, intOrangeNoFill5, intPinkNoFill4, intGreenNoFill6, intTanNoFill1, intGrayNoFill3, 3)
                End If
                'write to worksheet with current subroutine
                'dcsvt.Ind = 0 - used for formatting in Excel
                WriteRow4(sFirstColumn_Out, sSecondColumn_Out, sThirdColumn_Out_VarDesc, sValuePadded, sVar_Units, 0)

            Catch ex As Exception
                MsgBox("Unhandled exception: " + ex.Message + " In function ParseBlockTableLine1 " + sVar + " " + blk.Name + " " + blk.TypeName)
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Returns True when sVar is a parameter or has Spec "Fixed". Otherwise RC stays False, and a
    ''' failed resolve shows a message box and also returns False.
    ''' </summary>
    Function GetFixed(ByRef blk As Object, ByRef sVar As String) As Boolean
        Dim RC As Boolean = False
        Dim lpt As Object = Nothing

        Dim stemp As String = ""

        Try
            lpt = blk.resolve(sVar)
            If lpt.IsParameter = True Then
                GetFixed = True
                Exit Function
            End If

            'This code determines if a connector is specified with a value
            'and no connecting pipeline, as a Fixed value.
            Try
                ' A failure to read Spec is treated as not fixed rather than reported.
                stemp = lpt.Spec
            Catch ex As Exception
                stemp = ""
            End Try
            If stemp = "Fixed" Then
                GetFixed = True
                Exit Function
            End If

        Catch ex As Exception
            MsgBox("Unhandled exception: " + ex.Message + " In function GetFixed " + sVar + " " + blk.Name + " " + blk.TypeName)
        End Try

        Return RC
    End Function

    ''' <summary>
    ''' Returns True only when the text read for sVar equals "Constant". A Double value is read in
    ''' current units and formatted before the comparison, and other types leave the text empty,
    ''' giving False. A failed resolve or read shows a message box and returns False.
    ''' </summary>
    Public Function GetEffMethodConstant(ByRef blk As Object, ByRef sVar As String) As Boolean

        Dim RC As Boolean = False
        Dim ptr As Object
        Dim sng As Double
        Dim str As String = ""


        Try
            ptr = blk.resolve(sVar)

            If TypeOf ptr.value Is String Then
                str = CStr(ptr.value)
            End If
            If TypeOf ptr.value Is Double Then
                sng = ptr.value("CurrentUnits")
                str = FormatValue(sng)
            End If


            If str = "Constant" Then
                RC = True
            End If


        Catch ex As Exception
            MsgBox("Unhandled exception: " + ex.Message + " in function GetEffMethodConstant, BlockType: " + blk.TypeName + " " + blk.Name)
        End Try

        Return RC
    End Function

#End Region

End Class
