' Builds the model input summary section of a report, writing it to an XML writer and, when their
' flags are set, to a CSV file, an Excel XML worksheet and paged text through WriteRow4. GetParse1
' walks each model object, looks up that object type's variable-name templates, and expands any
' "*" placeholder into stage, drive, pump or strategy indices. It passes each resulting name,
' usually only when GetFixed accepts it, to ParseBlockTableLine1 to write the row. The counts used
' for expansion come from the object itself through late-bound resolve(...).value calls, which
' needs Option Strict off. The Block, SubBlock and Table XML elements opened before the object
' loop are closed after it in reverse order.
Option Strict Off
Option Explicit On


Partial Public Class Reporter

#Region "GetReport Subs"

    ''' <summary>
    ''' Does nothing unless bCategoryModelInputSummary is True. oFile is late-bound; this method
    ''' writes to it only when bYesCsvReport is on, but it is passed to every ParseBlockTableLine1
    ''' call.
    ''' </summary>
    Public Sub GetParse1(ByRef oFile As Object)

        'Write header
        If bCategoryModelInputSummary = True Then
            ' The Excel close tags at the end of the method are guarded by this same flag, so the
            ' header written here and those closing tags stay paired.
            If bYesExcelReport = True Then
                CreateWorkSheetHeader(sModelInputSummary)
                CreateTableHeader4(144, 128, 352, 96, 96, 352, 2)
                CreateRow4(sModelInputSummary, sW0, sModelInputSummary, sW0, sW0, sW0, 2, 3)
                CreateRow4(sW0, sW0, sW0, sW0, sW0, sW0, 0, 3)
                CreateRow4(sW0, sW0, sW0, sW0, sW0, sW0, 0, 3)
            End If

            ' ibI is a class-level block counter that is not reset here, so each call gets the
            ' next index. The text ends with a double quote and '>', so sbIndex must supply the
            ' attribute name and its opening quote.
            ibI = ibI + 1
            oXml.WriteLine(sW3 & "<Block" & sbIndex & ibI.ToString & """>")

            If bYesCsvReport = True Then
                oFile.WriteLine("     " & sModelInputSummary)
                oFile.WriteLine()
            End If

            ' With paging on, a new page is started and the line count set to 1. The count is set
            ' back to 0 just before the header row, whether or not paging ran.
            If bYesPages = True Then
                WritePage(miPageNum, sW6)
                msLineCount = 1
            End If
            oXml.WriteLine(sW6 & "<Title>" & sModelInputSummary & "</Title>")

            ' isbI numbers SubBlocks the same way ibI numbers Blocks. ssbIndex must also end with
            ' an open quote.
            isbI = isbI + 1
            oXml.WriteLine(sW6 & "<SubBlock" & ssbIndex & isbI.ToString & """>")
            oXml.WriteLine(sW9 & "<Table>")

            ' The CSV column header gains a unit column only when bYesUOMCol is set.
            If bYesCsvReport Then
                If bYesUOMCol = False Then
                    oFile.WriteLine("  Process Type  , Model, Variable, Value")
                Else
                    oFile.WriteLine("  Process Type  , Model, Variable, Value, " & msUnit)
                End If
            End If
            ' The process type header carries padding spaces. The same three headers, together
            ' with msTitleVariable and msUnit, go to both the Excel row and WriteRow4.
            Dim sHeader1 As String = "   Process Type   "
            Dim sHeader2 As String = "Model"
            Dim sHeader3 As String = "Value"
            msLineCount = 0
            If bYesExcelReport = True Then
                CreateRow4New(sHeader1, sHeader2, msTitleVariable, sHeader3, msUnit, msVariablePath, 11, 11, 11, 11, 11, 11, 1)
            End If
            ' The final 0 marks this as the header row. Stage headings later pass 1 in the same
            ' position.
            WriteRow4(sHeader1, sHeader2, msTitleVariable, sHeader3, msUnit, 0)

            Dim sObjectType As String = ""
            Dim sObjectName As String = ""
            Dim sVariableName As String = ""
            Dim sSolverVariableValue As String = ""
            Dim iCount As Integer = 0

            Dim bFound As Boolean = False
            ' Each object's rows come from the variable templates registered for its TypeName.
            ' Turbines, drive lists and pump lists take the dedicated branch; every other type
            ' goes through the per-template chain further down.
            For Each obj In smModelObjList

                sObjectType = obj.TypeName
                sObjectName = obj.Name
                msblkType = sObjectType
                msblkName = sObjectName
                ' Item is read without a ContainsKey check, unlike the vector lookups, so every
                ' object type in the list needs an entry here.
                Dim mylist As List(Of String) = mModelVarDictionary.Item(sObjectType)
                iCount = mylist.Count
                Dim sListItem As String


                ' Multi-stage turbines and drive or pump lists expand their templates with their
                ' own ordering rules before writing any row.
                If sObjectType = smMultiStageTurbine Or sObjectType = smDriveList Or sObjectType = smPumpList Then

                    If sObjectType = smMultiStageTurbine Then
                        ' myTempList collects the turbine's scalar templates, meaning those
                        ' without "*", except nStages, which is written separately.
                        Dim myTempList As List(Of String) = New List(Of String)
                        'StageEffCurve 
                        'InterStageType(i) 
                        'nStages
                        'SteamOut("Extr*").F
                        'sPout(*)
                        'sTout(*)
                        'SteamIn("Ind*").F
                        'ConstEff(*)
                        Dim searchstr1 As String = "nStages"
                        ' myNewList collects the per-stage templates, the ones containing "*", for
                        ' expansion once the stage count is known.
                        Dim myNewList As List(Of String) = New List(Of String)
                        Dim parsechar1 As String = ""
                        For ii = 0 To iCount - 1
                            sListItem = mylist.Item(ii)
                            sVariableName = sListItem
                            parsechar1 = sVariableName
                            If parsechar1.IndexOf("*") <> -1 Then
                                myNewList.Add(sListItem)
                            Else
                                If sListItem <> searchstr1 Then
                                    myTempList.Add(sListItem)
                                End If

                            End If
                        Next
                        Dim iMyTempCount = myTempList.Count
                        ' Scalar turbine inputs are written first, each only if GetFixed reports
                        ' it as fixed.
                        If iMyTempCount > 0 Then
                            For jj = 0 To iMyTempCount - 1
                                sVariableName = myTempList.Item(jj)
                                'check for fixed
                                bFound = GetFixed(obj, sVariableName)
                                If bFound Then ParseBlockTableLine1(obj, sObjectType, sObjectName, sVariableName, oFile)
                            Next
                        End If
                        Dim sNStages As String = "nStages"
                        Dim numofstages As Integer = 0
                        ' If nStages cannot be resolved, the user sees a message box and the stage
                        ' count falls back to 0, so no stage rows follow.
                        Try
                            numofstages = obj.resolve(sNStages).value
                        Catch ex As Exception
                            numofstages = 0
                            Dim smsg As String = ex.Message + " In function GetObjectsCategory1 " + numofstages.ToString + " " + obj.Name + " " + obj.TypeName
                            MsgBox("Unhandled exception: " + smsg)
                        End Try
                        ' nStages is always written, without a GetFixed check, between the scalar
                        ' rows and the stage blocks.
                        ParseBlockTableLine1(obj, sObjectType, sObjectName, sNStages, oFile)
                        Dim strStage As String = "Stage "
                        Dim strStageName As String = ""
                        Dim numOfStageInputs As Integer = myNewList.Count
                        Dim myStageList As List(Of String) = New List(Of String)
                        ' Example: with 3 stages, stages 1 and 2 can list InterStageType,
                        ' extraction and induction flows, while stage 3 gets only sPout(3),
                        ' sTout(3) and possibly ConstEff(3). A turbine with N stages has N-1
                        ' interstage points.
                        If numofstages > 0 And numOfStageInputs > 0 Then
                            For ii = 1 To numofstages
                                ' myStageList is rebuilt for each stage, so a stage heading
                                ' reflects only that stage's fixed inputs.
                                myStageList.Clear()
                                For jj = 0 To numOfStageInputs - 1
                                    ' bFound is reset for every template. Otherwise a True left
                                    ' from an earlier template could add a name whose own test
                                    ' never ran, for example when the interstage type matches
                                    ' neither case.
                                    bFound = False
                                    sListItem = myNewList.Item(jj)
                                    ' Each template is matched by exact text, so a template
                                    ' spelled differently in the dictionary is silently skipped
                                    ' for every stage.
                                    If sListItem = "InterStageType(*)" AndAlso ii < numofstages Then
                                        sVariableName = sListItem.Replace("*", ii.ToString)
                                        bFound = GetFixed(obj, sVariableName)
                                        If bFound Then myStageList.Add(sVariableName)
                                    End If
                                    If sListItem = "sPout(*)" Then
                                        sVariableName = sListItem.Replace("*", ii.ToString)
                                        bFound = GetFixed(obj, sVariableName)
                                        If bFound Then myStageList.Add(sVariableName)
                                    End If
                                    If sListItem = "sTout(*)" Then
                                        sVariableName = sListItem.Replace("*", ii.ToString)
                                        bFound = GetFixed(obj, sVariableName)
                                        If bFound Then myStageList.Add(sVariableName)
                                    End If
                                    ' Replacing "*" turns SteamOut("Extr*").F into
                                    ' SteamOut("Extr1").F for stage 1. The flow is checked only
                                    ' when the interstage type at that point is "Both" or
                                    ' "Extraction".
                                    If sListItem = "SteamOut(""Extr*"").F" AndAlso ii < numofstages Then
                                        Dim strStageInterstageType As String = ""
                                        strStageInterstageType = "InterStageType(*)".Replace("*", ii.ToString)

                                        ' The interstage type name is built from the same index,
                                        ' so the extraction flow at point ii is judged by
                                        ' InterStageType(ii).
                                        Dim interType As String = GetInterStageType(obj, strStageInterstageType)

                                        sVariableName = sListItem.Replace("*", ii.ToString)
                                        If interType = "Both" Then bFound = GetFixed(obj, sVariableName)
                                        If interType = "Extraction" Then bFound = GetFixed(obj, sVariableName)
                                        If bFound Then myStageList.Add(sVariableName)
                                    End If
                                    ' Induction mirrors extraction: it is listed only when the
                                    ' interstage type is "Both" or "Induction".
                                    If sListItem = "SteamIn(""Ind*"").F" AndAlso ii < numofstages Then
                                        Dim myStageInterstageType As String = ""
                                        myStageInterstageType = "InterStageType(*)".Replace("*", ii.ToString)

                                        Dim interType As String = GetInterStageType(obj, myStageInterstageType)

                                        sVariableName = sListItem.Replace("*", ii.ToString)
                                        If interType = "Both" Then bFound = GetFixed(obj, sVariableName)
                                        If interType = "Induction" Then bFound = GetFixed(obj, sVariableName)
                                        If bFound = True Then myStageList.Add(sVariableName)

                                    End If
                                    ' Per-stage constant efficiency is listed only when the
                                    ' turbine's EffMethod calls for a constant efficiency.
                                    ' EffMethod is re-read for every stage.
                                    If sListItem = "ConstEff(*)" Then
                                        Dim myEffMethodNeedsConstantEff = False

                                        Dim strEffMethod As String = "EffMethod"
                                        myEffMethodNeedsConstantEff = GetEffMethodConstant(obj, strEffMethod)
                                        If myEffMethodNeedsConstantEff Then
                                            sVariableName = sListItem.Replace("*", ii.ToString)
                                            bFound = GetFixed(obj, sVariableName)
                                            If bFound = True Then myStageList.Add(sVariableName)
                                        End If

                                    End If
                                Next
                                Dim stageInputCount As Integer = myStageList.Count
                                ' The "Stage n" heading is written only when at least one input of
                                ' that stage is fixed, so stages without fixed inputs leave no
                                ' trace in the report.
                                If stageInputCount > 0 Then
                                    strStageName = strStage + ii.ToString
                                    WriteRow4("", "", strStageName, "", "", 1)
                                    If bYesExcelReport = True Then
                                        CreateRow4New("", "", strStageName, "", "", "", 14, 14, 14, 15, 16, 14, 3)
                                    End If

                                    For kk = 0 To stageInputCount - 1
                                        sListItem = myStageList.Item(kk)
                                        sVariableName = sListItem
                                        Dim parsestring As String = sVariableName
                                        ' InStr is 1-based and returns 0 when the text is absent.
                                        ' The searches omit the leading "S", so any name
                                        ' containing teamOut("Extr or teamIn("Ind matches.
                                        Dim iTest As Integer = InStr(parsestring, "teamOut(""Extr")
                                        Dim iTest2 As Integer = InStr(parsestring, "teamIn(""Ind")
                                        If iTest > 0 Then
                                            ' Extraction rows pass 1 in the ninth and tenth
                                            ' optional positions, induction rows in the ninth and
                                            ' eleventh, and other stage rows in the ninth only.
                                            ParseBlockTableLine1(obj, sObjectType, sObjectName, sVariableName, oFile, , , , 1, 1)
                                        ElseIf iTest2 > 0 Then
                                            ParseBlockTableLine1(obj, sObjectType, sObjectName, sVariableName, oFile, , , , 1, , 1)
                                        Else
                                            ParseBlockTableLine1(obj, sObjectType, sObjectName, sVariableName, oFile, , , , 1)
                                        End If

                                    Next
                                End If
                            Next
                        End If
                    End If


                    ' Drive and pump lists split their templates into per-item vectors, marked
                    ' "(*)", and list-level scalars.
                    If sObjectType = smDriveList Or sObjectType = smPumpList Then

                        Dim myDriveList As List(Of String) = New List(Of String)
                        Dim myTempDriveList As List(Of String) = New List(Of String)

                        For ii = 0 To iCount - 1
                            sListItem = mylist.Item(ii)
                            sVariableName = sListItem
                            Dim sParsechars As String = sVariableName
                            If sParsechars.IndexOf("(*)") <> -1 Then
                                myDriveList.Add(sListItem)
                            Else
                                myTempDriveList.Add(sListItem)
                            End If
                        Next

                        ' The number-of-drives or number-of-pumps row is written without a
                        ' GetFixed check, ahead of the per-item rows.
                        If sObjectType = smDriveList Then ParseBlockTableLine1(obj, sObjectType, sObjectName, smDriveListNoDrives, oFile)
                        If sObjectType = smPumpList Then ParseBlockTableLine1(obj, sObjectType, sObjectName, smPumpListNoPumps, oFile)
                        Dim bFoundVector = False
                        Dim iVectorNum = myDriveList.Count
                        Dim iNumberOfDrives As Integer = 0
                        If iVectorNum > 0 Then
                            sListItem = myDriveList.Item(0)

                            Dim sParseDriveChars As String = sListItem
                            If sParseDriveChars.IndexOf("(*)") <> -1 Then
                                ' The item count comes from the variable named in
                                ' mVectorVarDictionary for this type. A type without an entry gets
                                ' no per-item rows.
                                bFoundVector = mVectorVarDictionary.ContainsKey(sObjectType)
                            End If
                            If bFoundVector Then
                                Dim valname As String
                                valname = mVectorVarDictionary.Item(sObjectType)
                                ' This resolve has no Try, so a failure here leaves the method
                                ' rather than falling back to 0 as nStages does.
                                iNumberOfDrives = CInt(obj.resolve(valname).value)
                            End If
                            If iNumberOfDrives > 0 Then
                                ' Rows are grouped by item: for drive 1 every vector template,
                                ' then drive 2, and so on. The first template of each item passes
                                ' 1 in the twelfth optional position, the rest in the ninth.
                                For jj = 1 To iNumberOfDrives
                                    For ii = 0 To iVectorNum - 1
                                        sListItem = myDriveList.Item(ii)
                                        sVariableName = sListItem.Replace("*", jj.ToString)
                                        bFound = GetFixed(obj, sVariableName)
                                        If bFound Then
                                            If ii = 0 Then
                                                ParseBlockTableLine1(obj, sObjectType, sObjectName, sVariableName, oFile, , , , , , , 1)
                                            Else
                                                ParseBlockTableLine1(obj, sObjectType, sObjectName, sVariableName, oFile, , , , 1)
                                            End If

                                        End If
                                    Next
                                Next
                            End If
                        End If
                        ' List-level scalars are written after all per-item rows, each only if
                        ' fixed.
                        Dim iDriveTemp = myTempDriveList.Count
                        If iDriveTemp > 0 Then
                            For ii = 0 To iDriveTemp - 1
                                sVariableName = myTempDriveList.Item(ii)
                                bFound = GetFixed(obj, sVariableName)
                                If bFound Then ParseBlockTableLine1(obj, sObjectType, sObjectName, sVariableName, oFile)
                            Next
                        End If

                    End If

                Else
                    'code block for all other objects here
                    For kk = 0 To iCount - 1
                        ' The ElseIf chain below picks one rule per template, so the order of the
                        ' checks decides which rule wins.
                        sListItem = mylist.Item(kk)
                        sVariableName = sListItem
                        Dim parsestring As String = sVariableName
                        If sObjectType = "GeneralModel" Then
                            'deal with strategies
                            If parsestring.IndexOf("(*)") <> -1 Then
                                ' A strategy count variable is named "n" plus the text
                                ' GetIndexString returns, with double quotes removed.
                                Dim stagenumbermodelComma As String = GetIndexString(parsestring)
                                Dim strategycount As String = "n" + stagenumbermodelComma

                                strategycount = Replace(strategycount, """", "")
                                Dim iStrategyCount = 0
                                Try
                                    ' A missing or unresolvable count quietly gives 0 strategies,
                                    ' with no message box, and the template is skipped.
                                    iStrategyCount = obj.resolve(strategycount).value
                                Catch ex As Exception
                                    iStrategyCount = 0
                                End Try
                                If iStrategyCount > 0 Then
                                    For ll = 1 To iStrategyCount
                                        Dim strategyVariableName As String
                                        ' Here the whole "(*)" is replaced, so "A(*)" becomes
                                        ' "A1". The vector branch replaces only "*", giving
                                        ' "A(1)".
                                        strategyVariableName = Replace(parsestring, "(*)", ll.ToString)
                                        Try
                                            ' Only active strategy variables are checked. Any
                                            ' exception while resolving or checking one skips that
                                            ' strategy and moves on to the next.
                                            If obj.resolve(strategyVariableName).IsActiveVariable Then
                                                bFound = GetFixed(obj, strategyVariableName)
                                                ' The strategy index and the unexpanded template go
                                                ' in the seventh and eighth positions.
                                                If bFound Then ParseBlockTableLine1(obj, sObjectType, sObjectName, strategyVariableName, oFile, , ll, sListItem)
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Next
                                End If
                            Else
                                bFound = GetFixed(obj, sListItem)
                                If bFound Then ParseBlockTableLine1(obj, sObjectType, sObjectName, sListItem, oFile)
                            End If

                        ElseIf (sObjectType = "Boiler" Or sObjectType = "Stm_Turb") And sListItem = "ConstEff" Then
                            ' Boiler and Stm_Turb report ConstEff only when EffMethod calls for a
                            ' constant efficiency, even if it is fixed.
                            Dim strEffMethod As String = "EffMethod"
                            Dim effMethodNeedsConstantEff As Boolean = GetEffMethodConstant(obj, strEffMethod)
                            bFound = False
                            If effMethodNeedsConstantEff Then
                                bFound = GetFixed(obj, sListItem)
                                If bFound Then ParseBlockTableLine1(obj, sObjectType, sObjectName, sListItem, oFile)
                            End If
                        ElseIf sObjectType = "DF_Boiler" And (sListItem = "Ffuel_1" Or sListItem = "Ffuel_2") Then
                            Dim strBalFuelList As String = "BalancingFuel"
                            ' Only the fuel flow that is not balancing can be an input. Balancing
                            ' on Fuel1 reports Ffuel_2, balancing on Fuel2 reports Ffuel_1, and
                            ' any other value reports neither.
                            Dim balancingFuel As String = GetBalancingFuelVal(obj, strBalFuelList)
                            bFound = False
                            If balancingFuel = "Fuel1" And sListItem = "Ffuel_2" Then
                                bFound = GetFixed(obj, sListItem)
                                If bFound Then ParseBlockTableLine1(obj, sObjectType, sObjectName, sListItem, oFile)
                            End If
                            If balancingFuel = "Fuel2" And sListItem = "Ffuel_1" Then
                                bFound = GetFixed(obj, sListItem)
                                If bFound Then ParseBlockTableLine1(obj, sObjectType, sObjectName, sListItem, oFile)
                            End If

                        ElseIf sObjectType = "MultiStageTurbine" And (sListItem = "SteamOut(""Extr*"").F" Or sListItem = "SteamIn(""Ind*"").F" Or sListItem = "ConstEff(*)") Then
                            ' This path resolves nStages again for each matching template, with
                            ' the same message box and zero fallback as the dedicated turbine
                            ' branch.
                            Dim sNStages As String = "nStages"
                            Dim numofstages As Integer = 0
                            Try
                                numofstages = obj.resolve(sNStages).value
                            Catch ex As Exception
                                numofstages = 0
                                Dim smsg As String = ex.Message + " In function GetObjectsCategory1 " + numofstages.ToString + " " + obj.Name + " " + obj.TypeName
                                MsgBox("Unhandled exception: " + smsg)
                            End Try
                            If sListItem = "ConstEff(*)" Then
                                Dim strEffMethod As String = "EffMethod"
                                Dim effMethodNeedsConstantEff As Boolean = GetEffMethodConstant(obj, strEffMethod)
                                bFound = False
                                If effMethodNeedsConstantEff Then
                                    ' Each stage's ConstEff row passes the stage number as the
                                    ' sixth argument, as the vector rows do.
                                    For iii = 1 To numofstages
                                        Dim sNewName2 = sListItem.Replace("*", iii.ToString)
                                        bFound = GetFixed(obj, sNewName2)
                                        If bFound Then ParseBlockTableLine1(obj, sObjectType, sObjectName, sNewName2, oFile, iii)
                                    Next
                                End If
                            Else
                                ' Interstage points run from 1 to nStages-1. With a failed resolve
                                ' the upper bound is -1 and the loop does not run.
                                Dim iNumInter As Integer = numofstages - 1
                                Dim baseInterStageType As String = "InterStageType(*)"
                                For iii = 1 To iNumInter
                                    Dim sNewName = baseInterStageType.Replace("*", iii.ToString)
                                    Dim interType As String = GetInterStageType(obj, sNewName)
                                    bFound = False
                                    Dim sNewName2 = sListItem.Replace("*", iii.ToString)
                                    If interType = "Both" Then bFound = GetFixed(obj, sNewName2)
                                    ' "Both" admits either flow, while "Extraction" and
                                    ' "Induction" each admit only their own template, so the same
                                    ' point can produce up to two rows across the two templates.
                                    If interType = "Extraction" And sListItem = "SteamOut(""Extr*"").F" Then bFound = GetFixed(obj, sNewName2)
                                    If interType = "Induction" And sListItem = "SteamIn(""Ind*"").F" Then bFound = GetFixed(obj, sNewName2)
                                    If bFound Then ParseBlockTableLine1(obj, sObjectType, sObjectName, sNewName2, oFile, iii)
                                Next
                            End If
                        ElseIf sObjectType = "Burner" And (sListItem = "BurnersinGroup(*)" Or sListItem = "BurnerOn(*)" Or sListItem = "FuelToBurners(*)") Then
                            ' Burner group vectors are passed unexpanded and without a GetFixed
                            ' check.
                            ParseBlockTableLine1(obj, sObjectType, sObjectName, sListItem, oFile)
                        ElseIf sObjectType = "Deaerator" And (sListItem = "VR" Or sListItem = "BlowSteam(""BlowSteam1"").F") Then
                            'deal with deaerator vent ratio or flow
                            Dim strmode As String = "DeaeratorMode"
                            ' The deaerator reports the vent ratio only in FixedVentRatio mode and
                            ' the vent steam flow only in FixedVentFlow mode. Any other mode
                            ' reports neither.
                            Dim DeaeratorMode As String = GetDeaeratorModeVal(obj, strmode)
                            bFound = False
                            If DeaeratorMode = "FixedVentRatio" And sListItem = "VR" Then
                                bFound = GetFixed(obj, sListItem)
                                If bFound Then ParseBlockTableLine1(obj, sObjectType, sObjectName, sListItem, oFile)
                            End If

                            If DeaeratorMode = "FixedVentFlow" And sListItem = "BlowSteam(""BlowSteam1"").F" Then
                                bFound = GetFixed(obj, sListItem)
                                If bFound Then ParseBlockTableLine1(obj, sObjectType, sObjectName, sListItem, oFile)
                            End If
                        ElseIf parsestring.IndexOf("(*)") <> -1 Then
                            'vector variables
                            Dim sVectorIndexName As String
                            ' Generic vectors need a count variable registered for the object
                            ' type; without one the template produces no rows.
                            Dim bFoundVector As Boolean = mVectorVarDictionary.ContainsKey(sObjectType)
                            If bFoundVector Then
                                Dim valname As String
                                valname = mVectorVarDictionary.Item(sObjectType)
                                Dim iNumberOfDrives As Integer = CInt(obj.resolve(valname).value)
                                ' InterStageType has one fewer element than the count, matching
                                ' the N-1 interstage points between N stages.
                                If "InterStageType(*)" = parsestring Then iNumberOfDrives = iNumberOfDrives - 1
                                For i = 1 To iNumberOfDrives
                                    ' Example: with a count of 2, sPout(*) expands to sPout(1) and
                                    ' sPout(2), each written with its index if fixed.
                                    sVectorIndexName = parsestring.Replace("*", i.ToString)
                                    bFound = GetFixed(obj, sVectorIndexName)
                                    If bFound Then
                                        ParseBlockTableLine1(obj, sObjectType, sObjectName, sVectorIndexName, oFile, i)
                                    End If
                                Next i
                            End If
                        Else

                            'all other variables here
                            bFound = GetFixed(obj, sListItem)
                            ' Plain scalars are the fallback case: written only when GetFixed
                            ' returns True.
                            If bFound Then ParseBlockTableLine1(obj, sObjectType, sObjectName, sListItem, oFile)
                        End If
                    Next
                End If
            Next
            ' The closing tags mirror the Table, SubBlock and Block opened before the object loop,
            ' in reverse order.
            oXml.WriteLine(sW9 & "</Table>")
            oXml.WriteLine(sW6 & "</SubBlock>")
            oXml.WriteLine(sW3 & "</Block>")
            If bYesExcelReport = True Then
                ' These closing tags share the bYesExcelReport guard with the header calls at the
                ' top of the method.
                oExcel.WriteLine(SL(2) & "</ss:Table>")
                oExcel.WriteLine(SL(1) & "</ss:Worksheet>")
            End If
        End If
    End Sub
#End Region

End Class
