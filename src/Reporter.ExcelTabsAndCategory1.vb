' Prepares an Excel report for the utilities simulation by resolving and clearing the report file,
' building the ordered list of worksheet tabs, mapping each report category to a tab title, and
' collecting the model types whose properties can be reported. Shared class state links the
' methods: GetCategory1Flag fills mModelVarDictionary, mVectorVarDictionary and smModelList and
' sets bCategoryModelInputSummary. GetListExcelTabs reads that flag together with
' CategoryDictionary and ListDictionary to fill sExcelTabList, so the flag only affects the tab
' list if it is set first. The remaining helpers shut down an Excel instance, write a text file
' and read the template folder from the registry.
Imports AUP_Global_VB_DotNet
Imports AspenCustomModelerLibrary
Imports Microsoft.Office.Interop.Excel

Partial Public Class Reporter


    'category 1 group/sub group flags
    '___________________________________
    'Dictionary of list of elements in categories
    'List of tabs in the excel
    'model type names

    '_________________________Lists of property names__________________________________
    '_________________end list of property names______________________________
    'Dictionary of model names associated with variable name list
    'Dictionary of model names associated with vector variable lengths
    'List of models present in the simulation

    Public Function CheckXLSXExistAndOpen() As Boolean
        ' Starts True, and each branch of the Try sets it False, so the function returns True only
        ' when the existence check or the delete throws.
        Dim bChecker As Boolean
        bChecker = True
        'Create new report file
        Dim sFullPathExcelReportFile As String
        sFullPathExcelReportFile = oGlobal.ExcelReportFile.value

        ' An empty setting falls back to the default report name in the simulation folder, or in
        ' the working folder when the simulation has no path yet.
        If sFullPathExcelReportFile = "" Then
            If Application.Simulation.Path <> "" Then
                sFullPathExcelReportFile = Application.Simulation.Path & "\" & sfReportExcelXLSX
            Else
                sFullPathExcelReportFile = Application.WorkingFolder & "\" & sfReportExcelXLSX
            End If
        Else
            Dim sDir As String
            Dim sfile As String
            ' For a setting of just "report.xlsx", sDir comes back empty and sfile is
            ' "report.xlsx", so the file is placed in the same fallback folder used above.
            sDir = System.IO.Path.GetDirectoryName(sFullPathExcelReportFile)
            sfile = System.IO.Path.GetFileName(sFullPathExcelReportFile)
            If sDir = "" Then
                If Application.Simulation.Path <> "" Then
                    sDir = Application.Simulation.Path
                Else
                    sDir = Application.WorkingFolder
                End If
            End If

            ' The path is rebuilt even when it already had a directory, so a full path comes out
            ' unchanged apart from the separator used.
            sFullPathExcelReportFile = sDir & "\" & sfile
        End If


        Try

            ' Any old report is removed up front so a fresh workbook can be written under the same
            ' name; a file held open by Excel makes Delete throw.
            If System.IO.File.Exists(sFullPathExcelReportFile) = True Then
                System.IO.File.Delete(sFullPathExcelReportFile)
                bChecker = False 'file has been deleted, share on     3Dec2015
            Else
                bChecker = False 'file   already deleted
            End If

        Catch Exp As Exception
            '180714
            If bfMsgTwice = False Then
                ' Setting the flag means the pop-up appears at most once while bfMsgTwice stays
                ' True; every later failure only writes to the simulation message log.
                bfMsgTwice = True
                MsgBox("Unable to create Excel report file " & sfReportExcelXLSX & ". Please check that this file is not in use.", MsgBoxStyle.Exclamation, "Aspen Utilities Planner")
            End If   'end   180714
            Application.Msg("New Excel Report is not created.")
        End Try

        Return bChecker

    End Function

    ''' <summary>
    ''' Fills sExcelTabList in sheet order: the category 1 tabs come first, then one tab per
    ''' distinct title from each enabled category 2+ entry.
    ''' </summary>
    Public Sub GetListExcelTabs()
        'add category1
        If bCategoryModelInputSummary = True Then sExcelTabList.Add(sModelInputSummary)
        If bCategoryOverallStreamWaterBalance = True Then sExcelTabList.Add(sOverallStreamWaterBalance)
        'add category 2+
        Dim sListKeys As List(Of String)
        ' The keys are copied into a list, so the loop below runs over a fixed snapshot of the
        ' categories.
        sListKeys = New List(Of String)(CategoryDictionary.Keys)
        Dim sKey As String
        Dim sNewTab As List(Of String)
        Dim ExcelLists As List(Of Object)
        ExcelLists = New List(Of Object)
        Dim bNewTabList As List(Of Boolean)
        bNewTabList = New List(Of Boolean)
        Dim slTemp As List(Of String)
        Dim i As Integer

        Dim sWorkSheetString As String
        ' Starts as an empty string rather than Nothing, so the Contains test always gets a
        ' string.
        sWorkSheetString = "" 'not null thing!!!

        For Each sKey In sListKeys
            If CategoryDictionary(sKey) = True Then
                slTemp = ListDictionary(sKey)
                ' CreateExcelLists fills ExcelLists and bNewTabList as parallel lists;
                ' bNewTabList(i) says whether element group i starts a new tab.
                CreateExcelLists(sKey, slTemp, ExcelLists, bNewTabList)
                i = 0
                For Each sNewTab In ExcelLists
                    ' i advances once per group, so bNewTabList needs at least as many entries as
                    ' ExcelLists.
                    If bNewTabList(i) = True Then
                        sWorkSheetString = GetWorkSheetString(ExcelLists, sNewTab, sKey)
                        ' Several categories map to the same title (sHeaders and sSteamHeaders
                        ' both give "Steam-Water Headers"), so a name is added only the first time
                        ' it appears.
                        If sExcelTabList.Contains(sWorkSheetString) = False Then
                            sExcelTabList.Add(sWorkSheetString)
                        End If

                    End If
                    i = i + 1
                Next
            End If
        Next


    End Sub

    ''' <summary>
    ''' Picks the sheet title from the category and, for grouped categories, from the model type in
    ''' listE(0). Returns an empty string when nothing matches. Categories that inspect listE(0)
    ''' need listE to have at least one element.
    ''' </summary>
    Public Function GetWorkSheetString(ByRef ExcelList As List(Of Object), ByRef listE As List(Of String), ByRef sCategory As String) As String
        Dim sWorkSheetString As String
        sWorkSheetString = ""
        Select Case sCategory
            ' The combined header category can yield any of four titles, while each single-utility
            ' header category below accepts only its own model type.
            Case sHeaders
                Select Case listE(0)
                    Case "SteamHeader"
                        sWorkSheetString = "Steam-Water Headers"
                    Case "PowerHeader"
                        sWorkSheetString = "Power Headers"
                    Case "FuelHeader"
                        sWorkSheetString = "Fuel Headers"
                    Case "Air_Mix"
                        sWorkSheetString = "Air Headers"
                End Select
            Case sSteamHeaders
                Select Case listE(0)
                    Case "SteamHeader"
                        sWorkSheetString = "Steam-Water Headers"
                End Select
            Case sPowerHeaders
                Select Case listE(0)
                    Case "PowerHeader"
                        sWorkSheetString = "Power Headers"
                End Select
            Case sFuelHeaders
                Select Case listE(0)
                    Case "FuelHeader"
                        sWorkSheetString = "Fuel Headers"
                End Select
            Case sAirHeaders
                Select Case listE(0)
                    ' Both "AirHeader" and "Air_Mix" lead to the same air header sheet.
                    Case "AirHeader", "Air_Mix"
                        sWorkSheetString = "Air Headers"
                End Select
            Case sUtilitiesSupplies
                Select Case listE(0)
                    Case "FeedAir"
                        sWorkSheetString = "Air Supplies"
                    Case "FeedFuel"
                        sWorkSheetString = "Fuel Supplies"
                    Case "FeedPower"
                        sWorkSheetString = "Power Supplies"
                    Case "FeedSteam"
                        sWorkSheetString = "Steam Supplies"
                End Select
            Case sUtilitiesSuppliesSteamWater
                Select Case listE(0)
                    Case "FeedSteam"
                        sWorkSheetString = "Steam Supplies"
                End Select
            Case sUtilitiesSuppliesFuel
                Select Case listE(0)
                    Case "FeedFuel"
                        sWorkSheetString = "Fuel Supplies"
                End Select
            Case sUtilitiesSuppliesPower
                Select Case listE(0)
                    Case "FeedPower"
                        sWorkSheetString = "Power Supplies"
                End Select
            Case sUtilitiesSuppliesAir
                Select Case listE(0)
                    Case "FeedAir"
                        sWorkSheetString = "Air Supplies"
                End Select
            Case sUtilitiesDemands
                Select Case listE(0)
                    Case "DemandAir"
                        sWorkSheetString = "Air Demands"
                    Case "DemandFuel"
                        sWorkSheetString = "Fuel Demands"
                    Case "DemandPower"
                        sWorkSheetString = "Power Demands"
                    Case "DemandSteam"
                        sWorkSheetString = "Steam Demands"
                    Case "Dual_Fuel_Demand"
                        sWorkSheetString = "Dual Fuel Demands"
                End Select
            Case sUtilitiesDemandsSteamWater
                Select Case listE(0)
                    Case "DemandSteam"
                        sWorkSheetString = "Steam Demands"
                End Select
            ' Example: sCategory = sUtilitiesDemandsFuel with listE(0) = "Dual_Fuel_Demand" gives
            ' "Dual Fuel Demands", the same title the combined demands category produces for that
            ' type.
            Case sUtilitiesDemandsFuel
                Select Case listE(0)
                    Case "DemandFuel"
                        sWorkSheetString = "Fuel Demands"
                    Case "Dual_Fuel_Demand"
                        sWorkSheetString = "Dual Fuel Demands"
                End Select
            Case sUtilitiesDemandsPower
                Select Case listE(0)
                    Case "DemandPower"
                        sWorkSheetString = "Power Demands"
                End Select
            Case sUtilitiesDemandsAir
                Select Case listE(0)
                    Case "DemandAir"
                        sWorkSheetString = "Air Demands"
                End Select
            Case sBoilersBurners, sSteamTurbines, sGasTurbines, sDeaerators, sLetdownsDesuperheaters, sPumps, sSteamFlash, _
                sSteamEjectors, sMultipliers, sEmissions, sPowerModels, sGeneralModels, sHeatExchangers, sCompressors, sSeparators
                ' For these equipment categories the category name is itself the sheet title, and
                ' listE is not read.
                sWorkSheetString = sCategory
            Case sSwitchableDrives
                Select Case listE(0)
                    Case "DriveList"
                        sWorkSheetString = "Drive Lists"
                    Case "PumpList"
                        sWorkSheetString = "Pump Lists"
                End Select
        End Select

        Return sWorkSheetString

    End Function

    ''' <summary>
    ''' Shuts down the Excel instance and makes sure its process ends. oXL is passed ByRef so the
    ''' caller's variable is cleared too.
    ''' </summary>
    Public Sub Kill_Excel(ByRef oXL As Microsoft.Office.Interop.Excel.Application)
        '180725
        If Object.Equals(oXL, Nothing) = False Then
            Dim HWND As Integer = oXL.Hwnd
            Dim theProcID As Integer = 0

            ' The Windows API fills theProcID with the id of the process that owns Excel's main
            ' window. The process is looked up before Quit because the window handle is gone once
            ' Excel closes.
            GetWindowThreadProcessId(HWND, theProcID)
            Dim oProc As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessById(theProcID)

            oXL.Quit()
            ' Releasing the COM reference lets the interop wrapper let go of Excel. Without it the
            ' process can linger after Quit.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(oXL)
            oXL = Nothing

            ' Quit can return before the process has ended, so the process is killed if it is
            ' still running.
            If oProc.HasExited = False Then oProc.Kill()
        End If
    End Sub

    ''' <summary>
    ''' Writes the whole string to file_name with StreamWriter's defaults, replacing any existing
    ''' file.
    ''' </summary>
    Public Sub SetFileContents(ByVal file_name As String, ByVal file_contents As String)
        Dim stream_writer As System.IO.StreamWriter
        ' Open the file.
        stream_writer = New System.IO.StreamWriter(file_name)

        ' Add the line of text.
        stream_writer.Write(file_contents)

        ' Close the file.
        stream_writer.Close()
    End Sub
    ' Locate the directory where the AUPReporter.xslt template file exists.

    Function AUPXSLTFileDir() As String
        ' Assigning to the function name sets the return value, so the result is an empty string
        ' when the registry key is missing.
        AUPXSLTFileDir = ""

        Dim oKeyLocSub As Microsoft.Win32.RegistryKey
        Dim AspenDir As String

        ' The subkey path depends on InternalVersion, so each installed version is looked up under
        ' its own key.
        AspenDir = "Software\\BelneLia\\AMSystem\\" & InternalVersion & "\\Dir"
        ' The key is opened read-only under HKEY_LOCAL_MACHINE. OpenSubKey returns Nothing when
        ' the key does not exist.
        oKeyLocSub = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(AspenDir, False)

        If Not oKeyLocSub Is Nothing Then
            ' The "Bin" value of that key becomes the result, and the key is closed once it has
            ' been read.
            AUPXSLTFileDir = oKeyLocSub.GetValue("Bin")
            oKeyLocSub.Close()
        End If
    End Function
    Public Sub GetCategory1Flag()
        'Checking Category 1 categories: Model input Summary, Overall Stream Water Balance
        bCategoryModelInputSummary = False
        'start set up white lists and mModelVarDictionary 
        'here we decide what property names we cann see (name of each property) in white list
        'then we use mModelVarDictionary to check if we have objects in the model  and decide if we can fill worsheet or not,

        'for vectors we use smLists

        'set up white list: model names associated with the list of property names
        mModelVarDictionary.Clear()
        ' Dictionary.Add throws on a duplicate key, and an exception here skips every Add after it
        ' in this block. Clearing the dictionary first lets the method run again without
        ' duplicates.
        Try
            mModelVarDictionary.Add(smDemandFuel, smDemandFuelVarList)
            mModelVarDictionary.Add(smDemandPower, smDemandPowerVarList)
            mModelVarDictionary.Add(smDemandSteam, smDemandSteamVarList)
            mModelVarDictionary.Add(smDemandAir, smDemandAirVarList)
            mModelVarDictionary.Add(smSteamHeader, smSteamHeaderVarList)
            mModelVarDictionary.Add(smFuelHeader, smFuelHeaderVarList)
            mModelVarDictionary.Add(smPowerHeader, smPowerHeaderVarList)
            mModelVarDictionary.Add(smBoiler, smBoilerVarList)
            mModelVarDictionary.Add(smDF_Boiler, smDF_BoilerVarList)
            mModelVarDictionary.Add(smHRSG, smHRSGVarList)
            mModelVarDictionary.Add(smStm_Turb, smStm_TurbVarList)
            mModelVarDictionary.Add(smMultiStageTurbine, smMultiStageTurbineVarList)
            mModelVarDictionary.Add(smGasTurbine, smGasTurbineVarList)
            mModelVarDictionary.Add(smDeaerator, smDeaeratorVarList)
            mModelVarDictionary.Add(smDeSuperheater, smDeSuperheaterVarList)
            mModelVarDictionary.Add(smStm_Flash, smStm_FlashVarList)
            mModelVarDictionary.Add(smSteamEjector, smSteamEjectorVarList)
            mModelVarDictionary.Add(smPump, smPumpVarList)
            mModelVarDictionary.Add(smDriveList, smDriveListVarList)
            mModelVarDictionary.Add(smPumpList, smPumpListVarList)
            mModelVarDictionary.Add(smAirAirExchanger, smAirAirExchangerVarList)
            mModelVarDictionary.Add(smAs_HeatEx, smAs_HeatExVarList)
            mModelVarDictionary.Add(smWW_Heatx, smWW_HeatxVarList)
            mModelVarDictionary.Add(smChiller, smChillerVarList)
            mModelVarDictionary.Add(smFuel_Vap, smFuel_VapVarList)
            mModelVarDictionary.Add(smCondenser, smCondenserVarList)
            mModelVarDictionary.Add(smHeater, smHeaterVarList)
            mModelVarDictionary.Add(smHeater_1, smHeater_1VarList)
            mModelVarDictionary.Add(smStm_Valve, smStm_ValveVarList)

            ' Each entry pairs a model type name with its property-name list. The loop below uses
            ' the list contents to decide whether the model type is reported.
            mModelVarDictionary.Add(smAirMultiplier, smAirMultiplierVarList)
            mModelVarDictionary.Add(smFuelMultiplier, smFuelMultiplierVarList)
            mModelVarDictionary.Add(smPowerMultiplier, smPowerMultiplierVarList)
            mModelVarDictionary.Add(smSteamMultiplier, smSteamMultiplierVarList)
            mModelVarDictionary.Add(smEmissionsNode, smEmissionsNodeVarList)
            mModelVarDictionary.Add(smEmissionsChimney, smEmissionsChimneyVarList)
            mModelVarDictionary.Add(smNOXEstimator, smNOXEstimatorVarList)
            mModelVarDictionary.Add(smCircuitBreaker, smCircuitBreakerVarList)
            mModelVarDictionary.Add(smStm_Mix, smStm_MixVarList)
            mModelVarDictionary.Add(smAir_Mix, smAir_MixVarList)
            mModelVarDictionary.Add(smFeedAir, smFeedAirVarList)
            mModelVarDictionary.Add(smFeedFuel, smFeedFuelVarList)
            mModelVarDictionary.Add(smFeedPower, smFeedPowerVarList)
            mModelVarDictionary.Add(smFeedSteam, smFeedSteamVarList)
            mModelVarDictionary.Add(smDual_Fuel_Demand, smDual_Fuel_DemandVarList)
            mModelVarDictionary.Add(smBurner, smBurnerVarList)
            mModelVarDictionary.Add(smCombustor, smCombustorVarList)
            mModelVarDictionary.Add(smGeneralModel, smGeneralModelVarList)
            mModelVarDictionary.Add(smSF_HeatEx, smSF_HeatExVarList)
            mModelVarDictionary.Add(smAF_HeatEx, smAF_HeatExVarList)
            mModelVarDictionary.Add(smFF_HeatEx, smFF_HeatExVarList)
            mModelVarDictionary.Add(smFuel_Heater, smFuel_HeaterVarList)
            mModelVarDictionary.Add(smFuel_Valve, smFuel_ValveVarList)
            mModelVarDictionary.Add(smAir_Valve, smAir_ValveVarList)
            mModelVarDictionary.Add(smCompressor, smCompressorVarList)
            mModelVarDictionary.Add(smFuel_Flash, smFuel_FlashVarList)
            mModelVarDictionary.Add(smAirHeader, smAirHeaderVarList)


        Catch Err As Exception
            ' The error is shown to the user and then execution continues, so the dictionary can
            ' be left partly filled.
            Dim Msg As String = Err.Message & " In function GetCategory1Flag, mModelVarDictionary "
            MsgBox("Unhandled exception: " & Msg)
        End Try

        ' Only the three model types with vector variables get an entry here. Each is paired with
        ' the name of the variable that gives its vector length.
        mVectorVarDictionary.Clear()
        Try
            mVectorVarDictionary.Add(smMultiStageTurbine, smMultiStageTurbinenStages)
            mVectorVarDictionary.Add(smDriveList, smDriveListNoDrives)
            mVectorVarDictionary.Add(smPumpList, smPumpListNoPumps)


        Catch Err As Exception
            Dim Msg As String = Err.Message & " In function GetCategory1Flag, mVectorVarDictionary "
            MsgBox("Unhandled exception: " & Msg)
        End Try

        'here is take only exist objects in Aspen Model
        Dim modelNames As List(Of String)
        ' The keys are copied into a list so the dictionary can be read by key inside the loop.
        modelNames = New List(Of String)(mModelVarDictionary.Keys)
        Dim sModelname As String
        Dim slist As List(Of String)
        For Each sModelname In modelNames
            slist = mModelVarDictionary(sModelname)
            ' A list with more than one entry is always kept. A single-entry list is kept only if
            ' that entry is not empty, so a list holding just "" means the model type has nothing
            ' to report. An empty list would throw at slist(0).
            If slist.Count > 1 Then
                'Vector
                smModelList.Add(sModelname)
            Else
                If slist(0) <> "" Then
                    ' smModelList is appended to but not cleared here, so it keeps whatever
                    ' entries it held before this call.
                    smModelList.Add(sModelname)

                End If
            End If
        Next


        'delete models that are not connected
        bCategoryModelInputSummary = GetObjectsCategory1(smModelList)

    End Sub

End Class
