' Finds simulation model objects that have at least one fixed variable of interest, and writes
' report rows and page markers to the XML writer oXml. GetObjectsCategory1 takes a list of type
' names and resolves every block name in AllFullBlockNamesByScript. For each object whose TypeName
' matches, it checks that type's variables with GetFixed under per-type rules and collects the
' matching objects in smModelObjList. The row writers share msLineCount and miNumOfPageLines for
' pagination and call a page-header writer when a page fills, so rows must go through them in
' report order. WritePage emits a page marker and advances the caller's page counter.
Imports System.Windows.Forms

Partial Public Class Reporter


    ''' <summary>
    ''' Returns True only when smModelObjList ends up non-empty. An object is added at most once for
    ''' each (type name, block) pair, because the variable loop stops at the first hit. A type name
    ''' that appears twice in list adds its objects again.
    ''' </summary>
    Public Function GetObjectsCategory1(ByRef list As List(Of String)) As Boolean
        Dim blMatchModelsFound As Boolean = False
        ' Cleared on each call, so the list holds only this call's matches.
        smModelObjList.Clear()

        ' Declared without a type, so TypeName, resolve and Name are late-bound and fail only at
        ' run time.
        Dim oModelObj
        Dim phyName As String
        Dim varList As List(Of String)
        Dim varAux As String = ""
        Dim varAux2 As String = ""
        Dim bYes As Boolean = False
        For Each s In list
            phyName = s
            ' Every block is resolved again for each entry in list, so the work grows as list
            ' count times block count.
            For Each k In AllFullBlockNamesByScript
                oModelObj = oASF.resolve(k)
                If oModelObj.TypeName = phyName Then
                    varList = mModelVarDictionary(phyName)
                    For j = 0 To varList.Count - 1
                        ' Reset for each variable so that a result from the previous variable
                        ' cannot add this object.
                        bYes = False
                        varAux = varList.Item(j)
                        varAux2 = varAux
                        ' For GeneralModel, the length of a vector variable is read from a
                        ' parameter named "n" plus the index string, with quotes stripped. For
                        ' example, an index string of "Feed" looks up nFeed.
                        If phyName = "GeneralModel" Then
                            bYes = False
                            If varAux2.IndexOf("(*)") <> -1 Then
                                Dim cntIndex As String = GetIndexString(varAux2)
                                Dim sName As String
                                sName = "n"c + cntIndex
                                sName = Replace(sName, """", "")
                                Dim iCount As Integer = 0
                                Try
                                    ' If this fails to resolve, the count becomes 0 and the vector
                                    ' variable leaves bYes False.
                                    iCount = oModelObj.resolve(sName).value
                                Catch ex As Exception
                                    iCount = 0
                                End Try
                                If iCount > 0 Then
                                    For iEx = 1 To iCount
                                        ' This removes the parentheses along with the star: with
                                        ' iEx = 2, "T(*)" becomes "T2". The later branches replace
                                        ' only "*", so there "X(*)" becomes "X(2)".
                                        Dim sVar As String = Replace(varAux2, "(*)", iEx.ToString)
                                        ' Elements that fail to resolve or are not active are
                                        ' skipped silently. The first fixed element is enough.
                                        Try
                                            If oModelObj.resolve(sVar).IsActiveVariable Then
                                                bYes = GetFixed(oModelObj, sVar)
                                                If bYes Then Exit For
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Next
                                End If
                            Else
                                ' A GeneralModel variable that is not a vector is checked directly
                                ' by name.
                                bYes = GetFixed(oModelObj, varAux)
                            End If
                        ElseIf (phyName = "Boiler" Or phyName = "Stm_Turb") And varAux = "ConstEff" Then
                            Dim sparm As String = "EffMethod"
                            Dim bYes2 As Boolean = GetEffMethodConstant(oModelObj, sparm)
                            bYes = False
                            If bYes2 Then
                                bYes = GetFixed(oModelObj, varAux)
                            End If
                        ElseIf phyName = "DF_Boiler" And (varAux = "Ffuel_1" Or varAux = "Ffuel_2") Then
                            Dim sparm As String = "BalancingFuel"
                            Dim sVal As String = GetBalancingFuelVal(oModelObj, sparm)
                            bYes = False
                            If sVal = "Fuel1" And varAux = "Ffuel_2" Then
                                bYes = GetFixed(oModelObj, varAux)
                            End If
                            If sVal = "Fuel2" And varAux = "Ffuel_1" Then
                                bYes = GetFixed(oModelObj, varAux)
                            End If
                        ElseIf phyName = "MultiStageTurbine" And (varAux = "SteamOut(""Extr*"").F" Or varAux = "SteamIn(""Ind*"").F" Or varAux = "ConstEff(*)") Then
                            Dim sName As String = "nStages"
                            Dim iCount As Integer = 0
                            Try
                                ' If nStages fails to resolve, a message box is shown and the
                                ' count stays 0, so neither stage loop below runs.
                                iCount = oModelObj.resolve(sName).value
                            Catch ex As Exception
                                iCount = 0
                                ' iCount is always 0 at this point, since it was reset just above.
                                Dim msg As String = ex.Message + " In function GetObjectsCategory1 " + iCount.ToString + " " + oModelObj.Name + " " + oModelObj.TypeName
                                Dim sMsg As String = "Unhandled exception: " + msg
                                MsgBox(sMsg)
                            End Try
                            ' Checks ConstEff(1) through ConstEff(nStages), stopping at the first
                            ' hit, and only when EffMethod is constant.
                            If varAux = "ConstEff(*)" Then
                                Dim sparm As String = "EffMethod"
                                Dim bYes2 As Boolean = GetEffMethodConstant(oModelObj, sparm)
                                bYes = False
                                If bYes2 Then
                                    For i = 1 To iCount
                                        Dim sVar = varAux.Replace("*", i.ToString)
                                        bYes = GetFixed(oModelObj, sVar)
                                        If bYes Then
                                            Exit For
                                        End If
                                    Next
                                End If
                            Else
                                ' There is one interstage between each pair of stages. For
                                ' example, 3 stages check InterStageType(1) and InterStageType(2);
                                ' 0 or 1 stages check none.
                                Dim iNumInter As Integer = iCount - 1 ' possible number of interstages
                                Dim sTemp = "InterStageType(*)"
                                For i = 1 To iNumInter
                                    Dim sVar As String = sTemp.Replace("*", i.ToString)
                                    Dim sVal As String = GetInterStageType(oModelObj, sVar)
                                    bYes = False
                                    ' With i = 1, SteamOut("Extr*").F becomes SteamOut("Extr1").F.
                                    Dim sVar2 = varAux.Replace("*", i.ToString)
                                    ' "Both" checks whichever of the two flows varAux names.
                                    ' "Extraction" and "Induction" check only their matching flow.
                                    If sVal = "Both" Then
                                        bYes = GetFixed(oModelObj, sVar2)
                                    End If
                                    If sVal = "Extraction" And varAux = "SteamOut(""Extr*"").F" Then
                                        bYes = GetFixed(oModelObj, sVar2)
                                    End If
                                    If sVal = "Induction" And varAux = "SteamIn(""Ind*"").F" Then
                                        bYes = GetFixed(oModelObj, sVar2)
                                    End If
                                    If bYes Then
                                        Exit For
                                    End If
                                Next
                            End If
                        ElseIf phyName = "Burner" And (varAux = "BurnersinGroup(*)" Or varAux = "BurnerOn(*)" Or varAux = "FuelToBurners(*)") Then
                            bYes = False
                            Try
                                If varAux = "BurnersinGroup(*)" Then
                                    Dim sName As String = "nBurnerGroups"
                                    Dim iG As Integer = oModelObj.resolve(sName).value
                                    Dim sVar As String
                                    For iEx = 1 To iG
                                        bYes = False
                                        sVar = varAux.Replace("*", iEx.ToString)
                                        bYes = GetFixed(oModelObj, sVar)
                                        If bYes Then
                                            Exit For
                                        End If
                                    Next
                                End If
                                If varAux = "BurnerOn(*)" Then
                                    Dim sName As String = "nBurners"
                                    Dim iCount As Integer = oModelObj.resolve(sName).value
                                    Dim sVar As String
                                    For iEx = 1 To iCount
                                        sVar = varAux.Replace("*", iEx.ToString)
                                        bYes = GetFixed(oModelObj, sVar)
                                        If bYes Then
                                            Exit For
                                        End If
                                    Next
                                End If
                                If varAux = "FuelToBurners(*)" Then
                                    Dim sName As String = "SetFuelIn"
                                    Dim vNames = oModelObj.resolve(sName)
                                    Dim list2 As New List(Of String)
                                    ' Each element of SetFuelIn is converted to a String and then
                                    ' used as a quoted index. For example, a fuel named Gas gives
                                    ' FuelToBurners("Gas").
                                    For Each item In vNames.value
                                        Dim s2 As String = item
                                        list2.Add(s2)
                                    Next
                                    For Each sFuel As String In list2
                                        Dim sVar As String
                                        sVar = varAux.Replace("*", """" + sFuel + """")
                                        bYes = GetFixed(oModelObj, sVar)
                                        If bYes Then
                                            Exit For
                                        End If
                                    Next
                                End If
                            Catch ex As Exception
                                Dim msg As String = ex.Message + " In function GetObjectsCategory1 " + varAux + " " + oModelObj.Name + " " + oModelObj.TypeName
                                Dim sMsg As String = "Unhandled exception: " + msg
                                MsgBox(sMsg)
                            End Try
                        ElseIf phyName = "Deaerator" And (varAux = "VR" Or varAux = "BlowSteam(""BlowSteam1"").F") Then
                            ' special case with 2 descriptions
                            Dim sparm As String = "DeaeratorMode"
                            ' VR counts only in FixedVentRatio mode, and the blow steam flow
                            ' counts only in FixedVentFlow mode.
                            Dim sVal As String = GetDeaeratorModeVal(oModelObj, sparm)
                            bYes = False
                            If sVal = "FixedVentRatio" And varAux = "VR" Then
                                bYes = GetFixed(oModelObj, varAux)
                            End If
                            If sVal = "FixedVentFlow" And varAux = "BlowSteam(""BlowSteam1"").F" Then
                                bYes = GetFixed(oModelObj, varAux)
                            End If
                        ElseIf varAux2.IndexOf("(*)") <> -1 Then
                            ' vector cases
                            If mVectorVarDictionary.ContainsKey(phyName) = True Then
                                Dim sCase = phyName
                                Dim sVar As String
                                Dim iAddParm = mVectorVarDictionary(sCase)
                                Dim iT As Integer = oModelObj.resolve(iAddParm).value
                                For i = 1 To iT
                                    sVar = varAux2.Replace("*", i.ToString)
                                    bYes = GetFixed(oModelObj, sVar)
                                    If bYes Then
                                        Exit For
                                    End If
                                Next
                            End If
                        Else
                            bYes = GetFixed(oModelObj, varAux)
                        End If
                        ' The first variable that returns True adds the object and skips the rest
                        ' of that type's variables.
                        If bYes = True Then
                            smModelObjList.Add(oModelObj)
                            Exit For
                        End If
                    Next

                End If
            Next
        Next
        If smModelObjList.Count > 0 Then
            blMatchModelsFound = True
        End If
        Return blMatchModelsFound
    End Function


    ''' <summary>
    ''' When bYesPages is set, msLineCount counts rows on the current page. A nonzero iStage at
    ''' exactly the last line pushes the row onto a new page. For example, with 40 lines per page
    ''' and msLineCount at 40, iStage = 1 raises the count to 41, which triggers the break.
    ''' </summary>
    Public Sub WriteRow4(ByVal sProcessType As String, ByVal sModel As String, ByRef sVariable As String, ByRef sValue As String, Optional ByRef sUnit As String = "", Optional ByRef iStage As Integer = 0)
        If bYesPages = True Then
            If iStage <> 0 And msLineCount = miNumOfPageLines Then
                msLineCount = msLineCount + 1
            End If
            If msLineCount > miNumOfPageLines Then
                msLineCount = 2
                WriteNewPage4()
                ' Because these parameters are ByVal, the block type and name repeated at the top
                ' of a new page do not change the caller's values.
                sProcessType = msblkType
                sModel = msblkName
            End If
        End If
        oXml.WriteLine(sW12 + "<Row>")
        oXml.WriteLine(sW15 + "<Column>" + sProcessType + "</Column>")
        oXml.WriteLine(sW15 + "<Column>" + sModel + "</Column>")
        ' Only "<" is escaped, and only in the variable and value columns. Process type, model and
        ' unit are written as given.
        oXml.WriteLine(sW15 + "<Column>" + Replace(sVariable, "<", "&lt;") + "</Column>")
        oXml.WriteLine(sW15 + "<Column bValue=""1"">" + Replace(sValue, "<", "&lt;") + "</Column>")
        If bYesUOMCol = True Then
            oXml.WriteLine(sW15 + "<Column>" + sUnit + "</Column>")
        End If
        oXml.WriteLine(sW12 + "</Row>")
        If bYesPages = True Then
            msLineCount = msLineCount + 1
        End If
    End Sub

    ''' <summary>
    ''' A row with an empty value and unit is treated as a heading. Its text is kept for repeating,
    ''' and miIndOverall records the line it occupies.
    ''' </summary>
    Public Sub WriteRow2B2(ByRef sVariable As String, ByRef sValue As String, Optional ByRef sUnit As String = "")
        Dim blNew As Boolean = False
        If sValue = "" And sUnit = "" Then
            msVariableOverall = sVariable
            msValueOverall = ""
            msUnitOverall = ""
            miIndOverall = msLineCount + 1
            blNew = True
        End If
        If bYesPages = True Then
            ' This break test uses >=, while WriteRow4 and WriteRow2B3 use >.
            If msLineCount >= miNumOfPageLines Then
                If blNew = True Then
                    msLineCount = 2
                    ' A heading that arrives when the page is full starts a new page itself rather
                    ' than being left alone at the bottom.
                    WriteNewPage2Overall()
                    miIndOverall = 3
                Else
                    ' These two are equal only when the heading was the row just written. In that
                    ' case no new page starts, and the row stays under its heading even past the
                    ' line limit.
                    If miIndOverall <> msLineCount Then
                        msLineCount = 3
                        WriteNewPage2Overall()
                        oXml.WriteLine(sW12 + "<Row>")
                        ' The heading is repeated on the new page with an empty value and unit.
                        ' The row then follows it, so the page starts at count 4 after this row.
                        oXml.WriteLine(sW15 + "<Column>" + msVariableOverall + "</Column>")
                        oXml.WriteLine(sW15 + "<Column>" + msValueOverall + "</Column>")
                        If bYesUOMCol = True Then
                            oXml.WriteLine(sW15 + "<Column>" + msUnitOverall + "</Column>")
                        End If
                        oXml.WriteLine(sW12 + "</Row>")
                        miIndOverall = 3
                    End If
                End If
            End If
        End If
        oXml.WriteLine(sW12 + "<Row>")
        oXml.WriteLine(sW15 + "<Column>" + sVariable + "</Column>")
        oXml.WriteLine(sW15 + "<Column bValue=""1"">" + sValue + "</Column>")
        If bYesUOMCol = True Then
            oXml.WriteLine(sW15 + "<Column>" + sUnit + "</Column>")
        End If
        oXml.WriteLine(sW12 + "</Row>")
        If bYesPages = True Then
            msLineCount = msLineCount + 1
        End If
    End Sub

    ''' <summary>
    ''' Works like WriteRow4 but writes only variable, value and unit. It restarts the line count at
    ''' 5 on a new page and does not repeat block names.
    ''' </summary>
    Public Sub WriteRow2B3(ByRef sVariable As String, ByRef sValue As String, Optional ByRef sUnit As String = "", Optional ByRef iStage As Integer = 0)
        If bYesPages = True Then
            If iStage <> 0 And msLineCount = miNumOfPageLines Then
                msLineCount = msLineCount + 1
            End If
            If msLineCount > miNumOfPageLines Then
                msLineCount = 5
                WriteNewPage3()
            End If
        End If
        oXml.WriteLine(sW12 + "<Row>")
        oXml.WriteLine(sW15 + "<Column>" + Replace(sVariable, "<", "&lt;") + "</Column>")
        oXml.WriteLine(sW15 + "<Column bValue=""1"">" + Replace(sValue, "<", "&lt;") + "</Column>")
        If bYesUOMCol = True Then
            oXml.WriteLine(sW15 + "<Column>" + sUnit + "</Column>")
        End If
        oXml.WriteLine(sW12 + "</Row>")
        If bYesPages = True Then
            msLineCount = msLineCount + 1
        End If
    End Sub


    ''' <summary>
    ''' iPageNum is ByRef, so the caller's counter advances. For example, 4 writes "Page 4" and
    ''' leaves the caller holding 5.
    ''' </summary>
    Public Sub WritePage(ByRef iPageNum As Integer, ByRef sWn As String)
        oXml.WriteLine(sWn + "<Page pNum=""" + iPageNum.ToString + """>Page " + iPageNum.ToString + "</Page>")
        iPageNum = iPageNum + 1
    End Sub

End Class
