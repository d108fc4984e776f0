' Walks the model blocks for one report category and writes each matching block as an XML
' SubBlock, with optional CSV lines and Excel output. CreateExcelLists splits the category into
' groups of model type names, each with a flag, and only flagged groups are processed. For each
' type in a group, every name in AllFullBlockNamesByScript is resolved, and blocks whose TypeName
' equals the type get a header (name, hierarchy, type) followed by a Table of variable rows built
' by ParseBlockTableLine and the burner-specific parsers. Variable names holding "(*)" are
' expanded into numbered names using a count read from the block. Class-level state (the SubBlock
' counter, page line count and mclsWorkSheetInfo) carries across blocks and groups; when worksheet
' info is present, blocks are collected and the worksheet is built once per group after its loops.
Option Strict Off
Option Explicit On

Imports System
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Collections.Generic
Imports System.Runtime.InteropServices

Partial Public Class Reporter

    ''' <summary>
    ''' The loops run model type outermost and block list innermost, so output is grouped by type in
    ''' the group's order, and by AllFullBlockNamesByScript order within a type. Every block is
    ''' resolved once per type, so the work grows as types times blocks. oFile is written only when
    ''' bYesCsvReport is set.
    ''' </summary>
    Public Sub GetParseCategoryBlocks3(ByRef list As List(Of String), ByRef sCategory As String, ByRef oFile As Object)
        Dim sFlowsheet As String = "Flowsheet"
        Dim sHier As String
        Dim sBlockName As String
        Dim iLastPos As Integer
        Dim oBlock As Object
        Dim sTyp As Object
        Dim bOk = True
        Dim sHierFromBlock As String = ""
        ' CreateExcelLists fills these two lists in parallel: one list of type names per group and
        ' one flag per group, both read by the same position.
        Dim lstOfListOfBlockNames = New List(Of Object)
        Dim lstOfListBoolTrueOneList = New List(Of Boolean)
        CreateExcelLists(sCategory, list, lstOfListOfBlockNames, lstOfListBoolTrueOneList)
        ' Indexes the flag list alongside the For Each. It is advanced at the bottom of every
        ' pass, skipped groups included, so the two lists stay aligned.
        Dim nCntList As Integer = 0
        For Each mlst As List(Of String) In lstOfListOfBlockNames

            ' A group whose flag is False produces nothing: no worksheet setup, no XML and no
            ' closing Excel tags.
            If (lstOfListBoolTrueOneList(nCntList) = True) Then
                CreateWorkSheetUp(lstOfListOfBlockNames, mlst, sCategory)
                For Each sModelType As String In mlst
                    For Each oFullBlockName As Object In AllFullBlockNamesByScript
                        ' With Option Strict Off, oBlock is late bound, and TypeName, resolve,
                        ' IsActiveVariable and value are all looked up at run time.
                        oBlock = oASF.resolve(oFullBlockName)

                        sTyp = oBlock.TypeName
                        ' These two are reset for each block. A top-level name leaves
                        ' sHierFromBlock untouched, so without the reset it would keep the
                        ' previous block's hierarchy when passed to GetPortName.
                        bOk = True
                        sHierFromBlock = ""
                        ' The match uses the raw TypeName. The Compressor relabelling further down
                        ' comes after this test, so it never affects which blocks are selected.
                        If sTyp = sModelType Then
                            sHier = oFullBlockName
                            sBlockName = oFullBlockName
                            ' The block name is split at the last dot. For "A.B.P1", sHier is
                            ' "A.B" and sBlockName is "P1". A name with no dot gets "Flowsheet"
                            ' and leaves sHierFromBlock empty.
                            iLastPos = sHier.LastIndexOf("."c)
                            If iLastPos = -1 Then
                                sHier = sFlowsheet
                                sBlockName = oFullBlockName
                                bOk = False
                            Else
                                sHier = sHier.Remove(iLastPos)
                                sBlockName = sBlockName.Substring(iLastPos + 1)
                                bOk = True
                            End If
                            If bOk = True Then
                                ' sHierFromBlock is set only for dotted names. It goes to
                                ' GetPortName when connection variables are expanded.
                                sHierFromBlock = sHier
                            End If

                            ' The counter is a class field, incremented before the write, so
                            ' numbering continues across groups and blocks and starts at one more
                            ' than its value on entry.
                            isbI = isbI + 1
                            oXml.WriteLine(sW6 + "<" + "SubBlock" + ssbIndex + (isbI).ToString + """>")
                            ' Pagination: every path clears bPageInBlock. If bPageInBlock was set,
                            ' the count restarts at 4. Otherwise 2 lines are added while count
                            ' plus 4 stays below miNumOfPageLines. For example, with 60 page lines
                            ' a count of 55 becomes 57, but a count of 56 (56+4=60, not below 60)
                            ' starts a new page.
                            If bYesPages Then
                                If bPageInBlock Then
                                    msLineCount = 4
                                    bPageInBlock = False
                                Else
                                    If (msLineCount + 4) < miNumOfPageLines Then
                                        msLineCount = msLineCount + 2
                                        bPageInBlock = False
                                    Else
                                        msLineCount = 4
                                        ' The continued title uses the class field msCategory, not
                                        ' the sCategory parameter, so the two must agree for the
                                        ' heading to match the category.
                                        oXml.WriteLine(sW6 + "<Title>" + msCategory & " (continued)" & "</Title>")
                                        WritePage(miPageNum, sW6)
                                        bPageInBlock = False
                                    End If
                                End If
                            End If
                            ' Relabels only the displayed type, based on the block's FluidType
                            ' value. Any fluid other than "Air" or "Gaseous Fuel" keeps
                            ' "Compressor". sModelType, used for every dictionary lookup below, is
                            ' unchanged.
                            If (sTyp = "Compressor") Then
                                Dim sFluidType As String
                                Dim oFluidType As Object
                                oFluidType = oBlock.resolve("FluidType")
                                sFluidType = oFluidType.Value
                                If (sFluidType = "Air") Then
                                    sTyp = "Air Compressor"
                                ElseIf (sFluidType = "Gaseous Fuel") Then
                                    sTyp = "Fuel Compressor"
                                End If
                            End If
                            If bYesCsvReport = True Then
                                oFile.WriteLine("Block: " + sBlockName)
                                oFile.WriteLine("Hierarchy: " + sHier)
                                oFile.WriteLine("Type: " & sTyp)
                                oFile.WriteLine()
                            End If
                            ' Three trailing spaces keep name, hierarchy and type apart when they
                            ' are joined into one Excel cell text. The padded strings are also
                            ' kept in class fields.
                            Dim sA As String = "   "
                            Dim sBlock As String = "Block: " + sBlockName + sA
                            Dim sHierarchy As String = "Hierarchy: " + sHier + sA
                            Dim sBlockType As String = "Type: " & sTyp
                            msBlockName = sBlock
                            msHierarchy = sHierarchy
                            msBlockType = sBlockType
                            oXml.WriteLine(sW9 + "<" + "BlockName" + ">" + sBlock + "</" + "BlockName" + ">")
                            oXml.WriteLine(sW9 + "<" + "Hierarchy" + ">" + sHierarchy + "</" + "Hierarchy" + ">")
                            oXml.WriteLine(sW9 + "<" + "BlockType" + ">" + sBlockType + "</" + "BlockType" + ">")
                            oXml.WriteLine(sW9 + "<" + "Table" + ">")

                            If bYesExcelReport Then
                                ' When worksheet info exists and bfClsYes is set, the block is
                                ' collected for a batch worksheet built after the group instead of
                                ' being written as rows now. Only blocks whose type equals the
                                ' info's sCase are collected.
                                If bfClsYes = True And Not (mclsWorkSheetInfo Is Nothing) Then
                                    If mclsWorkSheetInfo.sCase = sModelType Then
                                        mclsWorkSheetInfo.oListOfBlocks.Add(oBlock)
                                        ' StrComp with vbTextCompare ignores case. Blocks not at
                                        ' top level get their full dotted name back, so "A.B.P1"
                                        ' is stored as "A.B.P1", while a top-level "P1" stays
                                        ' "P1".
                                        If StrComp(sHier, sFlowsheet, vbTextCompare) <> 0 Then
                                            sBlockName = sHier + "." + sBlockName
                                        End If
                                        mclsWorkSheetInfo.sListOfBlockNames.Add(sBlockName)
                                        mclsWorkSheetInfo.sListOfHierarchyNames.Add(sHier)
                                        ' Overwritten for each collected block, so the info ends
                                        ' up holding the last block's type, including any
                                        ' Compressor relabel.
                                        mclsWorkSheetInfo.sType = sTyp
                                    End If
                                Else
                                    'Excel column headers
                                    CreateRow2(sW0, sW0, sW0, 0, 3, 0)
                                    Dim sText As String = sBlock + "  " + sHierarchy + "  " + sBlockType
                                    CreateRow2ANew(sText, 13, 3)
                                End If
                            End If

                            ' On success this is replaced by the dictionary's list. On failure the
                            ' fresh empty list stays, so every variable loop below is skipped.
                            Dim lstVar As New List(Of String)
                            Try
                                lstVar = ModelVarDictionary(sModelType)
                            Catch ex As Exception
                                ' Execution continues after the message, with no variables for
                                ' this type.
                                Dim sMsg As String = ex.Message + " In function GetParseCategoryBlocks, ModelVarDictionary BlockType: " + sModelType
                                MsgBox("Unhandled exception: " + sMsg)
                            End Try

                            If bYesCsvReport Then
                                oFile.WriteLine("Variable , Value")
                            End If

                            Dim sRowTitle As String = "Variable"
                            Dim sRowValue As String = "Value"

                            If bYesExcelReport = True Then
                                ' The Excel column header needs bfClsYes False and no worksheet
                                ' info. This is narrower than the fallback taken at the
                                ' block-header step, which runs whenever either of those
                                ' conditions fails.
                                If bfClsYes = False And mclsWorkSheetInfo Is Nothing Then
                                    CreateRow2New(sRowTitle, sRowValue, msUnit, msVariablePath, 11, 11, 11, 11, 1)
                                End If
                            End If
                            ' Written for every block whatever the Excel setting. It uses
                            ' msTitleVariable as the title, while the Excel header uses the
                            ' literal "Variable".
                            WriteRow2B3(msTitleVariable, sRowValue, msUnit, 0)
                            Dim lstBlockVars As List(Of String)
                            lstBlockVars = lstVar
                            ' Active variable names are recorded only from the first block of a
                            ' case, while the list is still empty, so later blocks add no
                            ' duplicates. A variable inactive on that first block is left out even
                            ' if it is active on later blocks.
                            If (bfClsYes = True And Not mclsWorkSheetInfo Is Nothing) Then
                                If (mclsWorkSheetInfo.sListOfBlockVarNamesOrg.Count = 0) And (lstBlockVars.Count > 0) Then
                                    For Each sName As String In lstBlockVars
                                        If (oBlock.resolve(sName).IsActiveVariable) Then
                                            mclsWorkSheetInfo.sListOfBlockVarNamesOrg.Add(sName)
                                        End If
                                    Next
                                End If
                            End If
                            'Depending on how the custom block was created, all variables, not just active ones are reported. Compare
                            'number of variables in class created and Excel worksheet info

                            If sModelType = smMultiStageTurbine Or sModelType = smDriveList Or sModelType = smPumpList Then
                                ' For turbine, drive and pump lists, variables split into vector
                                ' names (holding "(*)") and static names. For example, "Power"
                                ' goes to the static list and "Eff(*)" goes to the vector list.
                                Dim lstStaticPart As List(Of String)
                                Dim lstVectorPart As List(Of String)
                                lstStaticPart = New List(Of String)
                                lstVectorPart = New List(Of String)
                                Dim sV1 As String = ""
                                Dim sV2 As String = ""
                                For i = 0 To lstBlockVars.Count - 1
                                    sV1 = lstBlockVars(i)
                                    If sV1.IndexOf("(*)") <> -1 Then
                                        lstVectorPart.Add(sV1)
                                    Else
                                        lstStaticPart.Add(sV1)
                                    End If
                                Next
                                ' Turbine order: static rows, the stage count row, then for each
                                ' stage a "Stage n" heading followed by that stage's vector rows.
                                If sModelType = smMultiStageTurbine Then
                                    If lstStaticPart.Count > 0 Then
                                        For Each sStaticVar As String In lstStaticPart
                                            'If the static table line has a *, ParseBlockTableLine will parse. Will not parse for other block types
                                            ParseBlockTableLine(oBlock, sStaticVar, sV2, oFile, -1, 0, "", 0, 0)
                                        Next
                                    End If
                                    ' The stage-count row is written even when there are no static
                                    ' variables.
                                    ParseBlockTableLine(oBlock, smMultiStageTurbinenStages, "", oFile, -1, 0, "", 0, 0)
                                    If lstVectorPart.Count > 0 Then

                                        Dim iVectorNum As Integer = lstVectorPart.Count

                                        Dim nStages As Integer = 0
                                        ' The name of the count variable comes from
                                        ' VectorVarDictionary for this type. If the type is
                                        ' absent, no stage rows are written and no message is
                                        ' shown.
                                        If VectorVarDictionary.ContainsKey(sModelType) Then
                                            Dim sActualName As String = ""
                                            Dim sBlockTypeName As String = sModelType
                                            Dim sObjNum = VectorVarDictionary(sBlockTypeName)
                                            Dim oName_num = oBlock.resolve(sObjNum)

                                            ' Late-bound assignment converts the block value to
                                            ' Integer. A count of zero or less skips all stage
                                            ' output.
                                            nStages = oName_num.value
                                            Dim sStage As String = "Stage "
                                            Dim sStageAndNumber As String = ""

                                            If nStages > 0 Then
                                                ' For example, with 2 stages and vectors "Eff(*)"
                                                ' and "P(*)", the output is Stage 1, Eff(1), P(1),
                                                ' then Stage 2, Eff(2), P(2). Replace swaps every
                                                ' "*", so the parentheses stay.
                                                For ii = 1 To nStages
                                                    sStageAndNumber = sStage + ii.ToString
                                                    Dim sStageValue As String = ""
                                                    Dim s1 As String = ""
                                                    WriteRow2B3(sStageAndNumber, sStageValue, s1, 1)

                                                    If bYesExcelReport Then
                                                        s1 = ""
                                                        sStageValue = ""
                                                        Dim s2 As String = ""
                                                        ' The Excel stage heading is written only when Excel
                                                        ' output is on. The row above is written regardless.
                                                        CreateRow2New(sStageAndNumber, s1, sStageValue, s2, 14, 15, 16, 14, 3)
                                                    End If

                                                    For iii = 0 To iVectorNum - 1
                                                        sActualName = lstVectorPart(iii).Replace("*", ii.ToString)
                                                        ParseBlockTableLine(oBlock, sActualName, sV2, oFile, -1, 0, "", 1, 0)
                                                    Next
                                                Next
                                            End If
                                        End If

                                    End If
                                Else
                                    ' Drive and pump lists use the opposite order from turbines:
                                    ' the item count row first, then vector rows for each item,
                                    ' and static rows last.
                                    If sModelType = smDriveList Then
                                        ParseBlockTableLine(oBlock, smDriveListNoDrives, "", oFile, -1, 0, "", 0, 0)
                                    End If
                                    If sModelType = smPumpList Then
                                        ParseBlockTableLine(oBlock, smPumpListNoPumps, "", oFile, -1, 0, "", 0, 0)
                                    End If
                                    Dim iVectorNum As Integer = lstVectorPart.Count
                                    If iVectorNum > 0 Then
                                        Dim nPrtNum As Integer = 0
                                        ' Without a VectorVarDictionary entry the vector rows are
                                        ' silently skipped here, unlike the generic vector branch,
                                        ' which shows a message.
                                        If VectorVarDictionary.ContainsKey(sModelType) Then
                                            Dim sActualName As String = ""
                                            Dim sBlockTypeName As String = sModelType
                                            Dim sObjNum = VectorVarDictionary(sBlockTypeName)
                                            Dim oObjNum = oBlock.resolve(sObjNum)
                                            nPrtNum = oObjNum.value

                                            If nPrtNum > 0 Then
                                                For ii = 1 To nPrtNum
                                                    For iii = 0 To iVectorNum - 1
                                                        sActualName = lstVectorPart(iii).Replace("*", ii.ToString)
                                                        ' Within each item, the first vector variable passes
                                                        ' 0,1 as the last two arguments and the rest pass
                                                        ' 1,0. With vectors "A(*)" and "B(*)" and 2 items,
                                                        ' the calls are A(1)[0,1], B(1)[1,0], A(2)[0,1],
                                                        ' B(2)[1,0].
                                                        If iii = 0 Then
                                                            ParseBlockTableLine(oBlock, sActualName, sV2, oFile, -1, 0, "", 0, 1)
                                                        Else
                                                            ParseBlockTableLine(oBlock, sActualName, sV2, oFile, -1, 0, "", 1, 0)
                                                        End If
                                                    Next
                                                Next ' nPrtNum
                                            End If
                                        End If
                                    End If
                                    If lstStaticPart.Count > 0 Then
                                        For Each sStaticVar As String In lstStaticPart
                                            ParseBlockTableLine(oBlock, sStaticVar, sV2, oFile, -1, 0, "", 0, 0)
                                        Next
                                    End If
                                End If

                            Else

                                For Each sV3 As String In lstBlockVars
                                    ' With VB string comparison, Nothing equals "", so both tests
                                    ' catch the same entries.
                                    If sV3 = "" Or sV3 = Nothing Then Continue For

                                    Dim sV4 As String = sV3
                                    Dim sV5 As String = sV3

                                    Dim listPortNames As New List(Of String)
                                    Dim listPortVarNames As New List(Of String)

                                    ' ".Connection(*)" is 14 characters, so iLL points just past
                                    ' it. For "Port.Connection(*).F", iPos is 4, the port path is
                                    ' "Port" and the suffix is ".F". iLL is computed even when the
                                    ' text is absent, but it is used only when found.
                                    Dim iPos As Integer = sV4.IndexOf(".Connection(*)")
                                    Dim iLL As Integer = iPos + 14
                                    If Not (iPos = -1) Then
                                        Dim bOk1 As Boolean = True
                                        Try
                                            Dim sVk As String
                                            Dim sV5p As String
                                            sVk = sV4.Remove(iPos)
                                            sV5p = sV5.Remove(0, iLL)
                                            Dim oObjBlk = oBlock.resolve(sVk)
                                            Dim sG As String
                                            Dim sPortName = ""
                                            ' Each connection of the resolved port yields a row
                                            ' named by the connection name plus the suffix, with
                                            ' the port name from GetPortName as its value.
                                            ' Connections with an empty or Nothing port name are
                                            ' skipped before either list is filled, so the two
                                            ' lists stay the same length.
                                            For Each oConn As Object In oObjBlk.connection
                                                sG = oConn.Name
                                                sPortName = GetPortName(sG, oFullBlockName, sHierFromBlock)
                                                If sPortName = Nothing Then sPortName = ""
                                                If sPortName = "" Then Continue For
                                                listPortVarNames.Add(sPortName)
                                                listPortNames.Add(oConn.Name + sV5p)
                                            Next
                                        Catch ex As Exception
                                            bOk1 = False
                                            Dim sMsg As String = ex.Message + " " + sV3 + " in function GetParseCategoryBlocks, " + "BlockType: " + sModelType + " " + sV3 + "     .Connection(*)"
                                            MsgBox("Unhandled exception: " + sMsg)
                                        End Try
                                        If bOk1 = True Then
                                            ' The two lists are paired by position. Because both
                                            ' are appended in the same pass, the empty-value
                                            ' fallback only applies if their counts differ.
                                            Dim nCnt As Integer = listPortVarNames.Count
                                            Dim nI As Integer = 0
                                            Dim sNameValue As String = ""
                                            For Each sVar1 As String In listPortNames
                                                If nI < nCnt Then
                                                    sNameValue = listPortVarNames(nI)
                                                Else
                                                    sNameValue = ""
                                                End If
                                                ParseBlockTableLine(oBlock, sVar1, sNameValue, oFile, -1, 0, "", 0, 0)
                                                nI = nI + 1
                                            Next
                                        End If
                                    Else
                                        Dim s2 As String = sV3
                                        ' Vector names for every type except GeneralModel.
                                        ' GeneralModel is handled in the scalar branch with its
                                        ' own count rule.
                                        If Not (s2.IndexOf("(*)") = -1) And sModelType <> "GeneralModel" Then
                                            Dim sVectorList As Boolean = True
                                            ' For Burner, sVectorList is set False, which
                                            ' suppresses the missing-definition message below for
                                            ' all Burner vector names. The generic
                                            ' VectorVarDictionary expansion still runs afterwards
                                            ' if the type is listed there.
                                            If sModelType = "Burner" Then
                                                Dim j As Integer
                                                sVectorList = False


                                                ' Expanded over the block's nBurnerGroups value. For
                                                ' example, 3 gives BurnersinGroup(1) to (3), each
                                                ' passed with its group number. A value of zero or
                                                ' less writes nothing.
                                                If s2 = "BurnersinGroup(*)" Then
                                                    Dim sG As String
                                                    sG = "nBurnerGroups"
                                                    Dim oHP As Object
                                                    oHP = oBlock.resolve(sG)
                                                    j = oHP.value
                                                    Dim s22 As String
                                                    For i = 1 To j
                                                        s22 = s2.Replace("*", i.ToString)
                                                        ParseBurnersinGroupTableLine(oBlock, s22, i, oFile)
                                                    Next
                                                End If

                                                ' Same pattern, counted by nBurners, one
                                                ' ParseBurnerOnTableLine call per burner number.
                                                If s2 = "BurnerOn(*)" Then
                                                    Dim sG As String
                                                    sG = "nBurners"
                                                    Dim oHP As Object
                                                    oHP = oBlock.resolve(sG)
                                                    j = oHP.value
                                                    Dim s22 As String
                                                    For i = 1 To j
                                                        s22 = s2.Replace("*", i.ToString)
                                                        ParseBurnerOnTableLine(oBlock, s22, i, oFile)
                                                    Next
                                                End If

                                                ' Fuel names come from the block's SetFuelIn value.
                                                ' Each one indexes the vector with a quoted name, so
                                                ' fuel Gas becomes FuelToBurners("Gas"). A repeated
                                                ' fuel name would make the dictionary Add throw.
                                                If s2 = "FuelToBurners(*)" Then
                                                    Dim sFuelIn As String
                                                    sFuelIn = "SetFuelIn"

                                                    Dim oFuelIn As Object
                                                    oFuelIn = oBlock.resolve(sFuelIn)
                                                    Dim oNames As List(Of String)
                                                    oNames = New List(Of String)
                                                    For Each oName As Object In oFuelIn.value
                                                        oNames.Add(oName)
                                                    Next

                                                    Dim sName As String
                                                    Dim dctFuelMatchNum As Dictionary(Of String, String)
                                                    dctFuelMatchNum = New Dictionary(Of String, String)

                                                    For Each sName In oNames
                                                        Dim sAct As String
                                                        sAct = s2.Replace("*", Chr(34) + sName + Chr(34))
                                                        dctFuelMatchNum.Add(sAct, sName)
                                                    Next
                                                    Dim oFTB As Object
                                                    Dim dctBurnersMatchedToFuel As New Dictionary(Of String, List(Of Integer))
                                                    Dim listFuelUsedInt As New List(Of Integer)
                                                    For Each sAct As String In dctFuelMatchNum.Keys
                                                        oFTB = oBlock.resolve(sAct)
                                                        Dim listAffectedBurners As New List(Of Integer)
                                                        ' Each value of a fuel's entry is a burner number.
                                                        ' It is stored in that fuel's sorted list and also
                                                        ' in a combined list used to find every burner in
                                                        ' use.
                                                        For Each iValue As Integer In oFTB.value
                                                            listAffectedBurners.Add(iValue)
                                                            listFuelUsedInt.Add(iValue)
                                                        Next
                                                        listAffectedBurners.Sort()
                                                        dctBurnersMatchedToFuel.Add(sAct, listAffectedBurners)
                                                    Next
                                                    ' Removes repeats from the sorted combined list. For
                                                    ' example, fuel A with {3,1} and fuel B with {1,2}
                                                    ' give 1,1,2,3, which becomes 1,2,3. An empty list
                                                    ' gives no burners.
                                                    listFuelUsedInt.Sort()
                                                    Dim listFuelOn As New List(Of Integer)
                                                    Dim nFuelOn As Integer = 0
                                                    For i = 0 To listFuelUsedInt.Count - 1
                                                        If i = 0 Then
                                                            nFuelOn = listFuelUsedInt(0)
                                                            listFuelOn.Add(nFuelOn)
                                                            Continue For
                                                        Else
                                                            If nFuelOn <> listFuelUsedInt(i) Then
                                                                nFuelOn = listFuelUsedInt(i)
                                                                listFuelOn.Add(nFuelOn)
                                                            End If
                                                        End If
                                                    Next
                                                    Dim sFrom As String = ""
                                                    Dim sTo As String = ""
                                                    Dim oKp As KeyValuePair(Of String, List(Of Integer))
                                                    Dim dctFuelsAffectingBurners As New Dictionary(Of Integer, List(Of String))
                                                    Dim nB As Integer
                                                    Dim listNonZeroValues As List(Of String)
                                                    ' Inverts the mapping to burner number → fuel names.
                                                    ' With the example above: 1 → A,B; 2 → B; 3 → A.
                                                    ' Every listed burner came from some fuel, so each
                                                    ' gets at least one name.
                                                    For Each nB In listFuelOn
                                                        'Now lets sort out which fuels effects this burner
                                                        listNonZeroValues = New List(Of String)
                                                        For Each oKp In dctBurnersMatchedToFuel
                                                            sFrom = oKp.Key
                                                            sTo = dctFuelMatchNum(sFrom)
                                                            If oKp.Value.Contains(nB) Then
                                                                listNonZeroValues.Add(sTo)
                                                            End If
                                                        Next
                                                        If listNonZeroValues.Count > 0 Then
                                                            dctFuelsAffectingBurners.Add(nB, listNonZeroValues)
                                                        End If
                                                    Next

                                                    Dim sp As String
                                                    sp = ""
                                                    ' The whole fuel table is written by one call, with
                                                    ' an empty name, the burner-to-fuel map and the fuel
                                                    ' name list.
                                                    ParseFuelToBurnersTableLine(oBlock, sp, dctFuelsAffectingBurners, oNames, oFile)

                                                End If
                                            End If
                                            ' Generic vector expansion. The type's count variable
                                            ' is resolved and every "*" is replaced by 1 to the
                                            ' count. For example, a count of 2 turns "T(*)" into
                                            ' T(1) and T(2), and the element number goes to
                                            ' ParseBlockTableLine.
                                            If VectorVarDictionary.ContainsKey(sModelType) Then
                                                Dim sActualName As String = ""
                                                Dim sBlockTypeName As String = sModelType
                                                Dim sObjNum = VectorVarDictionary(sBlockTypeName)
                                                Dim oObj_num = oBlock.resolve(sObjNum)
                                                Dim j1 As Integer
                                                j1 = oObj_num.value

                                                For jj = 1 To j1
                                                    sActualName = sV3.Replace("*", jj.ToString)
                                                    ParseBlockTableLine(oBlock, sActualName, "", oFile, jj, 0, "", 0, 0)
                                                Next 'jj
                                            Else
                                                ' Shown only for non-Burner types whose vector has
                                                ' no count entry. The variable then gets no rows.
                                                If sVectorList Then
                                                    MsgBox("Vector variable (*): " + sV3 + " in function GetParseCategoryBlocks, " + "BlockType: " + sModelType + " is missing")
                                                End If
                                            End If
                                        Else
                                            Dim s As String = ""
                                            If sModelType = "GeneralModel" Then
                                                Dim sg1 As String
                                                Dim sIndex As String
                                                Dim sInd As String
                                                sg1 = sV3
                                                If (sg1.IndexOf("(*)") <> -1) Then
                                                    'Now make "n(*)". Will give us the number of variables. Count will be either Int or String
                                                    'After we have "n(*)", count, if false, return. If TRUE loop through variables
                                                    sIndex = GetIndexString(sg1)
                                                    sInd = "n"c + sIndex
                                                    sInd = Replace(sInd, Chr(34), "")
                                                    Dim jj As Integer = 0
                                                    Try
                                                        ' If the count variable cannot be resolved or
                                                        ' converted, the count falls back to 0 and no
                                                        ' element rows are written.
                                                        jj = oBlock.resolve(sInd).value
                                                    Catch ex As Exception
                                                        jj = 0
                                                    End Try
                                                    'Now we have the number of variables, call parse etc. for individual variables.
                                                    If jj > 0 Then
                                                        Dim ss1 As String
                                                        For i = 1 To jj
                                                            ' Unlike the other branches, the whole "(*)" is
                                                            ' replaced, so the parentheses go: "X(*)" with i = 2
                                                            ' becomes "X2".
                                                            ss1 = Replace(sg1, "(*)", i.ToString)
                                                            Try
                                                                ' Only active elements are written, each with its
                                                                ' element number and the original pattern name. A
                                                                ' failure on one element is ignored and the loop
                                                                ' moves to the next.
                                                                If oBlock.resolve(ss1).IsActiveVariable Then ParseBlockTableLine(oBlock, ss1, s, oFile, -1, i, sV3, 0, 0)
                                                            Catch ex As Exception
                                                            End Try
                                                        Next
                                                    End If

                                                Else
                                                    ParseBlockTableLine(oBlock, sV3, s, oFile, -1, 0, "", 0, 0)
                                                End If

                                            Else
                                                ' Scalar variables of every type other than
                                                ' GeneralModel are written as a single row.
                                                ParseBlockTableLine(oBlock, sV3, s, oFile, -1, 0, "", 0, 0)
                                            End If
                                        End If

                                    End If

                                Next
                            End If
                            ' A blank CSV line separates blocks.
                            If bYesCsvReport Then
                                oFile.WriteLine()
                            End If
                            ' Closes the Table and SubBlock opened for this block. Every matched
                            ' block writes both, even with no variables.
                            oXml.WriteLine(sW9 + "</" + "Table" + ">")
                            oXml.WriteLine(sW6 + "</" + "SubBlock" + ">")
                        End If
                    Next
                Next
                ' Runs once per group after all its types and blocks. Collected blocks are
                ' gathered, written and the info released in that order. Otherwise the Excel
                ' stream's table and worksheet tags are closed.
                If bYesExcelReport = True Then
                    If bfClsYes = True And Not (mclsWorkSheetInfo Is Nothing) Then
                        'Create the Excel reports code here
                        GetWorkSheetData()
                        CreateWorkSheet()
                        DeletemCWorkSheetInfo()
                    Else
                        oExcel.WriteLine(SL(2) + "</ss:Table>")
                        oExcel.WriteLine(SL(1) + "</ss:Worksheet>")
                    End If
                End If
            End If
            ' Advanced for every group, processed or not, to keep the flag index in step with the
            ' group list.
            nCntList = nCntList + 1
        Next

    End Sub

End Class
