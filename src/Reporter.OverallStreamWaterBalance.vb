' Sorts the model's blocks by type into shared lists, decides whether the overall stream/water
' balance section is reported, then writes that section as XML and, depending on the options, as
' CSV, Excel and page rows. GetCategory2Flag must run before GetParse2, because it clears and
' refills the lists and sets the flag that GetParse2 checks. GetParse2 writes the section framing
' and calls ParseTableLine2 once per block, group by group, passing the group heading only with
' the first block. ParseTableLine2 resolves one variable, formats its value and unit, and writes
' an optional heading row and one value row. With Option Strict Off, calls on Object such as
' resolve, value and TypeName bind late, at run time.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO

Partial Public Class Reporter

    ''' <summary>
    ''' Resolves sVar on the block: a String value is returned unchanged, a Double is read in
    ''' current units and formatted by FormatValue, and any other type gives an empty string. After
    ''' an exception a message box is shown and the empty result is returned.
    ''' </summary>
    Public Function GetBalancingFuelVal(ByRef blk As Object, ByRef sVar As String) As String
        Dim sResult As String = ""
        Try
            Dim oVar = blk.resolve(sVar)
            Dim oResult = oVar.value
            Dim dResult As Double
            If TypeOf oResult Is String Then
                sResult = oVar.value
            End If
            If TypeOf oResult Is Double Then
                ' Reads the value again with the "CurrentUnits" argument rather than using
                ' oResult, so the number matches the units shown elsewhere in the report.
                dResult = oVar.value("CurrentUnits")
                sResult = FormatValue(dResult)
            End If

        Catch ex As Exception
            ' The message names this function, the block type and the block name so the failing
            ' variable can be traced.
            Dim sErr As String = ex.Message & " in function GetBalancingFuelVal, BlockType: " & blk.TypeName & " " & blk.Name
            MsgBox("Unhandled exception: " & sErr)
        End Try
        Return sResult
    End Function

    ''' <summary>
    ''' Uses the same resolve-and-format steps as GetBalancingFuelVal; only the function name in the
    ''' error message differs.
    ''' </summary>
    Public Function GetDeaeratorModeVal(ByRef blk As Object, ByRef sVar As String) As String
        Dim sResult As String = ""
        Try
            Dim oVar = blk.resolve(sVar)
            Dim oResult = oVar.value
            Dim dResult As Double
            If TypeOf oResult Is String Then
                sResult = oVar.value
            End If
            If TypeOf oResult Is Double Then
                dResult = oVar.value("CurrentUnits")
                sResult = FormatValue(dResult)
            End If

        Catch ex As Exception
            Dim sErr As String = ex.Message & " in function GetDeaeratorModeVal, BlockType: " & blk.TypeName & " " & blk.Name
            MsgBox("Unhandled exception: " & sErr)
        End Try
        Return sResult
    End Function

    ''' <summary>
    ''' Uses the same resolve-and-format steps as GetBalancingFuelVal; only the function name in the
    ''' error message differs.
    ''' </summary>
    Public Function GetInterStageType(ByRef blk As Object, ByRef sVar As String) As String
        Dim sResult As String = ""
        Try
            Dim oVar = blk.resolve(sVar)
            Dim oResult = oVar.value
            Dim dResult As Double
            If TypeOf oResult Is String Then
                sResult = oVar.value
            End If
            If TypeOf oResult Is Double Then
                dResult = oVar.value("CurrentUnits")
                sResult = FormatValue(dResult)
            End If

        Catch ex As Exception
            Dim sErr As String = ex.Message & " in function GetInterStageType, BlockType: " & blk.TypeName & " " & blk.Name
            MsgBox("Unhandled exception: " & sErr)
        End Try
        Return sResult
    End Function
 

    ''' <summary>
    ''' Rebuilds the block lists that GetParse2 reads and sets bCategoryOverallStreamWaterBalance;
    ''' calling it again gives the same lists rather than adding to them.
    ''' </summary>
    Public Sub GetCategory2Flag()
        ' Reset first, so the section stays off when no matching blocks are found, even if an
        ' earlier call had turned it on.
        bCategoryOverallStreamWaterBalance = False
        ' Clearing every list before the scan stops a repeated call from adding each block twice.
        WaterMakeupFeedSteamObjList.Clear()
        BoilerBlowdownBoilerObjList.Clear()
        BoilerBlowdownHRSGObjList.Clear()
        BoilerBlowdownDF_BoilerObjList.Clear()
        SteamVentSteamHeaderObjList.Clear()
        SteamLeakingDemandSteamObjList.Clear()
        SteamHeaderWaterBlowdownObjList.Clear()
        ' Each full block name is resolved through oASF, and the block's type decides which list,
        ' if any, it joins.
        For Each sName As Object In AllFullBlockNamesByScript
            Dim oBlk = oASF.resolve(sName)
            Select Case oBlk.TypeName
                Case "FeedSteam"
                    ' A FeedSteam block counts only when its IsWaterMakeUp flag is set; other feed
                    ' streams are left out of the balance.
                    If oBlk.resolve("IsWaterMakeUp").value Then
                        WaterMakeupFeedSteamObjList.Add(oBlk)
                    End If
                Case "Boiler"
                    BoilerBlowdownBoilerObjList.Add(oBlk)
                Case "HRSG"
                    BoilerBlowdownHRSGObjList.Add(oBlk)
                Case "DF_Boiler"
                    BoilerBlowdownDF_BoilerObjList.Add(oBlk)
                ' A steam header joins two lists, so it is reported under both the water blowdown
                ' and the steam vent headings.
                Case "SteamHeader"
                    SteamVentSteamHeaderObjList.Add(oBlk)
                    SteamHeaderWaterBlowdownObjList.Add(oBlk)
                Case "DemandSteam"
                    ' A DemandSteam block counts only when its IsSteamLeak flag is set.
                    If oBlk.resolve("IsSteamLeak").value Then
                        SteamLeakingDemandSteamObjList.Add(oBlk)
                    End If
            End Select

        Next
        ' The section is enabled only when at least one block was found and the
        ' bYesCategoryOverallStreamWaterBalance option is on; otherwise it stays False.
        If WaterMakeupFeedSteamObjList.Count > 0 Or BoilerBlowdownBoilerObjList.Count > 0 Or BoilerBlowdownHRSGObjList.Count > 0 _
          Or BoilerBlowdownDF_BoilerObjList.Count > 0 Or SteamVentSteamHeaderObjList.Count > 0 Or SteamLeakingDemandSteamObjList.Count > 0 _
          Or SteamHeaderWaterBlowdownObjList.Count > 0 Then
            If bYesCategoryOverallStreamWaterBalance = True Then
                bCategoryOverallStreamWaterBalance = True
            Else
                bCategoryOverallStreamWaterBalance = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Does nothing unless GetCategory2Flag has enabled the section; otherwise it writes the
    ''' section title, a column header row, five groups of block rows and the closing tags.
    ''' </summary>
    Public Sub GetParse2(ByRef oFile)

        If bCategoryOverallStreamWaterBalance = True Then

            If bYesExcelReport Then
                CreateWorkSheetHeader(sOverallStreamWaterBalance)
                CreateTableHeader2(256, 127, 127, 512, 2)
                CreateRow2(sOverallStreamWaterBalance, sW0, sOverallStreamWaterBalance, 2, 3, 1)
                CreateRow2(sW0, sW0, sW0, 0, 3, 0)
            End If
            ' ibI counts sections across the report and numbers this Block element; isbI below
            ' numbers the SubBlock element the same way.
            ibI += 1

            ' Opens the Block element that is closed at the end of this method, after the table
            ' and sub-block.
            oXml.WriteLine(sW3 & "<Block" & sbIndex & ibI.ToString & """>")
            If bYesCsvReport Then
                oFile.WriteLine("     " & sOverallStreamWaterBalance)
                oFile.WriteLine()
            End If
            If bYesPages Then
                msLineCount = 1
                WritePage(miPageNum, sW6)
            End If

            oXml.WriteLine(sW6 & "<Title>" & sOverallStreamWaterBalance & "</Title>")

            isbI += 1
            oXml.WriteLine(sW6 & "<SubBlock" & ssbIndex & isbI.ToString & """>")
            oXml.WriteLine(sW9 & "<Table>")

            If bYesCsvReport Then
                If bYesUOMCol = False Then
                    oFile.WriteLine("Variable , Value")
                Else
                    oFile.WriteLine("Variable , Value, " & msUnit)
                End If
            End If

            Dim sVariable As String = "Variable", sValue As String = "Value"
            If bYesExcelReport Then
                CreateRow2New(sVariable, sValue, msUnit, msVariablePath, 11, 11, 11, 11, 1)

            End If
            ' The Variable/Value/Unit header row is passed to WriteRow2B2 whatever the CSV and
            ' Excel options are.
            WriteRow2B2(msTitleVariable, sValue, msUnit)

            'Water Makeup
            '*******************************************************************************
            Dim oTmpList As New List(Of Object)
            Dim iCnt As Integer
            iCnt = BoilerBlowdownBoilerObjList.Count
            If iCnt > 0 Then
                For iJ = 0 To iCnt - 1
                    oTmpList.Add(BoilerBlowdownBoilerObjList.Item(iJ))
                Next
            End If
            iCnt = BoilerBlowdownHRSGObjList.Count
            If iCnt > 0 Then
                For iJ = 0 To iCnt - 1
                    oTmpList.Add(BoilerBlowdownHRSGObjList.Item(iJ))
                Next
            End If

            iCnt = BoilerBlowdownDF_BoilerObjList.Count
            If iCnt > 0 Then
                For iJ = 0 To iCnt - 1
                    oTmpList.Add(BoilerBlowdownDF_BoilerObjList.Item(iJ))
                Next
            End If

            ' sTitle stays empty; passing it for every block after the first makes ParseTableLine2
            ' skip the heading row.
            Dim oObj
            Dim sTitle As String = ""

            iCnt = WaterMakeupFeedSteamObjList.Count
            If iCnt > 0 Then
                For iJ = 0 To iCnt - 1
                    oObj = WaterMakeupFeedSteamObjList.Item(iJ)
                    ' Only the first block gets the heading. For example, three makeup feed
                    ' streams give one Water Makeup heading followed by three value rows.
                    If iJ = 0 Then
                        ParseTableLine2(oObj, sWaterMakeupVariable, sWaterMakeup, oFile)
                    Else
                        ParseTableLine2(oObj, sWaterMakeupVariable, sTitle, oFile)
                    End If
                Next
            End If

            'Boiler Blowdown
            '*******************************************************************************

            iCnt = oTmpList.Count
            ' Groups are written in a fixed order: water makeup, boiler blowdown, header water
            ' blowdown, steam vent, steam leaking. An empty group writes nothing, not even its
            ' heading.
            If iCnt > 0 Then
                For iJ = 0 To iCnt - 1
                    oObj = oTmpList.Item(iJ)
                    If iJ = 0 Then
                        ParseTableLine2(oObj, sBoilerBlowdownVariable, sBoilerBlowdown, oFile)
                    Else
                        ParseTableLine2(oObj, sBoilerBlowdownVariable, sTitle, oFile)
                    End If
                Next
            End If

            'Steam Header/Water Blowdown
            '*********************************************************************
            iCnt = SteamHeaderWaterBlowdownObjList.Count
            If iCnt > 0 Then
                For iJ = 0 To iCnt - 1
                    oObj = SteamHeaderWaterBlowdownObjList.Item(iJ)
                    If iJ = 0 Then
                        ParseTableLine2(oObj, sSteamHeaderWaterBlowdownVariable, sSteamHeaderWaterBlowdown, oFile)
                    Else
                        ParseTableLine2(oObj, sSteamHeaderWaterBlowdownVariable, sTitle, oFile)
                    End If
                Next
            End If

            'Steam Header/Steam Vent
            '*********************************************************************
            iCnt = SteamVentSteamHeaderObjList.Count
            If iCnt > 0 Then
                For iJ = 0 To iCnt - 1
                    oObj = SteamVentSteamHeaderObjList.Item(iJ)
                    If iJ = 0 Then
                        ParseTableLine2(oObj, sSteamVentVariable, sSteamVent, oFile)
                    Else
                        ParseTableLine2(oObj, sSteamVentVariable, sTitle, oFile)
                    End If
                Next
            End If

            'Steam Leaking
            '*********************************************************************
            iCnt = SteamLeakingDemandSteamObjList.Count
            If iCnt > 0 Then
                For iJ = 0 To iCnt - 1
                    oObj = SteamLeakingDemandSteamObjList.Item(iJ)
                    If iJ = 0 Then
                        ParseTableLine2(oObj, sSteamLeakingVariable, sSteamLeaking, oFile)
                    Else
                        ParseTableLine2(oObj, sSteamLeakingVariable, sTitle, oFile)
                    End If
                Next
            End If

            ' Closing tags are written in the reverse order of the openings above: table,
            ' sub-block, then block.
            oXml.WriteLine(sW9 & "</Table>")
            oXml.WriteLine(sW6 & "</SubBlock>")
            oXml.WriteLine(sW3 & "</Block>")
            If bYesExcelReport Then
                ' Ends the Excel table and worksheet for this section.
                oExcel.WriteLine(SL(2) & "</ss:Table>")
                oExcel.WriteLine(SL(1) & "</ss:Worksheet>")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes one block's variable as a report row; when sTitle is not empty, a group heading row
    ''' is written first.
    ''' </summary>
    Public Sub ParseTableLine2(ByRef blk As Object, ByRef sVar As String, ByRef sTitle As String, ByRef oFile As Object)
        Dim oVar As Object, oResult As Object, dResult As Double
        Dim sVal As String = ""
        Dim sUnit As String = ""
        Dim sVariableTitle As String = "***"
        Dim sVariableTitleExcel As String = ""
        Dim sVariablePath As String = ""

        ' The full path of the variable fills the last column of the Excel value row.
        sVariablePath = blk.GetPath & "." & sVar

        Try
            oVar = blk.resolve(sVar)
            oResult = oVar.value

            If TypeOf oResult Is String Then
                sVal = oVar.value
                Try
                    ' The unit lookup has its own Try, so a variable without units still reports
                    ' its value, with a blank unit.
                    sUnit = oVar.Units("CurrentUnits")
                Catch ex As Exception
                    sUnit = ""
                End Try
            End If
            If TypeOf oResult Is Double Then
                Try
                    sUnit = oVar.Units("CurrentUnits")

                Catch ex As Exception
                    sUnit = ""
                End Try

                dResult = oVar.value("CurrentUnits")
                sVal = FormatValue(dResult)
            End If

            ' In Visual Basic a String compared with Nothing is also equal when it is empty, so
            ' any missing unit becomes "".
            If sUnit = Nothing Then

                sUnit = ""
            End If

            If sTitle <> "" Then

                sVariableTitle = sTitle

                sVariableTitleExcel = sTitle

                ' The heading's CSV form fills the same columns as a value row. For example,
                ' "Water Makeup" with unit "t/h" and no unit column gives "Water Makeup (t/h), ".
                ' With a unit column it gives "Water Makeup, , ", and the unit goes in its own
                ' column on each row.
                If bYesUOMCol = False Then
                    If sUnit <> "" Then
                        sVariableTitle = sVariableTitle & " (" & sUnit & "), "
                        ' The Excel heading gets the unit in parentheses only when there is no
                        ' unit column; with a unit column it is the bare title.
                        sVariableTitleExcel = sVariableTitleExcel & " (" & sUnit & ")"
                    Else
                        sVariableTitle = sVariableTitle & ", "
                    End If
                Else
                    sVariableTitle = sVariableTitle & ", " & ", "
                End If

                If bYesCsvReport Then
                    oFile.WriteLine(sVariableTitle)

                End If
                ' s3 puts the fixed section label into the fourth Excel column of the heading row.
                Dim s1 As String = "", s2 As String = "", s3 As String = "Block 2 - Overall Stream/Water Balance", s4 As String = ""
                If bYesExcelReport Then

                    CreateRow2New(sVariableTitleExcel, s1, s2, s3, 14, 15, 16, 14, 3)

                End If

                WriteRow2B2(sVariableTitleExcel, s1, s4)
                ' Once the heading is written, the text becomes the block's "name, value" row,
                ' which is written below.
                sVariableTitle = blk.Name & ", " & sVal

            Else
                sVariableTitle = blk.Name & ", " & sVal
            End If

            If bYesCsvReport = True Then

                ' With a unit column, the unit is added to the row. For example, block B1 with
                ' value text 12.5 and unit t/h gives "     B1, 12.5, t/h".
                If bYesUOMCol = True Then
                    sVariableTitle = blk.Name & ", " & sVal & ", " & sUnit

                End If
                ' The five-space indent sets value rows apart from the unindented heading rows.
                sVariableTitle = "     " & sVariableTitle

                oFile.WriteLine(sVariableTitle)
            End If
            ' Excel and WriteRow2B2 take the value and unit in separate columns, so their title is
            ' only the indented block name.
            sVariableTitle = blk.Name
            sVariableTitle = "     " & sVariableTitle

            ' WriteRow2B2 gets the value and unit with sWS attached, while the Excel row gets the
            ' plain value and the unit with sWS in front.
            Dim sVal1 As String = sVal & sWS
            Dim sUnit1 As String = sWS & sUnit
            If bYesExcelReport = True Then

                CreateRow2New(sVariableTitle, sVal, sUnit1, sVariablePath, 14, 15, 16, 14, 3)

            End If
            WriteRow2B2(sVariableTitle, sVal1, sUnit1)
        Catch ex As Exception

            ' After an error, the rest of this block's rows are skipped and the report goes on
            ' with the next block; the message gives only the block type.
            Dim sErr As String = ex.Message & " in function ParseTableLine2, BlockType: " & blk.TypeName
            MsgBox("Unhandled exception: " & sErr)
        End Try
    End Sub

End Class
