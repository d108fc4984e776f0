' Scans every block listed in AllFullBlockNamesByScript, resolves each one through oASF and reads
' its TypeName, and raises one Boolean flag per report category that has at least one block of a
' matching type. It then rebuilds five tables held on Reporter: CategoryDictionary pairs each
' category key with its flag, ListDictionary pairs the same keys with their list values,
' ModelVarDictionary maps block types to variable lists, VectorVarDictionary names the count
' variable of three types, and GeneralModelDictionary maps general-model variable expressions to
' port notes. Every table is cleared before it is filled, so calling the method again replaces
' earlier results instead of adding to them. Each table is filled in its own Try block, so a
' failure in one shows a message box, leaves that table partly filled, and still lets the later
' tables be built.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.ControlChars

Partial Public Class Reporter

#Region "Methods - public"

    ''' <summary>
    ''' Takes no arguments and returns nothing; its results are the flag fields and the five tables.
    ''' Only the flags and CategoryDictionary depend on AllFullBlockNamesByScript as it stands at
    ''' the call. The other four tables get the same fixed content on every run.
    ''' </summary>
    Public Sub GetCategory3Flags()

        ' Every flag is reset first because the loop below only ever sets flags to True; without
        ' the reset, a category found on an earlier call would still be reported after its last
        ' block was removed.
        bCategoryHeaders = False
        bCategorySteamHeaders = False
        bCategoryPowerHeaders = False
        bCategoryFuelHeaders = False
        bCategoryAirHeaders = False

        ' bCategoryHeaders, bCategoryUtilitiesSupplies, bCategoryUtilitiesDemands and
        ' bCategorySteamFlash are reset here but matched by no case in the loop, so each of them
        ' stays False for the whole method.
        bCategoryUtilitiesSupplies = False
        bCategoryUtilitiesSuppliesSteamWater = False
        bCategoryUtilitiesSuppliesFuel = False
        bCategoryUtilitiesSuppliesPower = False
        bCategoryUtilitiesSuppliesAir = False
        bCategoryUtilitiesDemands = False
        bCategoryUtilitiesDemandsSteamWater = False
        bCategoryUtilitiesDemandsFuel = False
        bCategoryUtilitiesDemandsPower = False
        bCategoryUtilitiesDemandsAir = False

        bCategoryBoilersBurners = False
        bCategorySteamTurbines = False
        bCategoryGasTurbines = False
        bCategoryDeaerators = False
        bCategoryLetdownsDesuperheaters = False

        bCategoryPumps = False
        bCategorySwitchableDrives = False
        bCategoryHeatExchangers = False

        ' Stm_Flash and Fuel_Flash blocks set bCategorySeparators below, not this flag.
        bCategorySteamFlash = False
        bCategorySteamEjectors = False
        bCategoryMultipliers = False
        bCategoryEmissions = False
        bCategoryPowerModels = False
        bCategoryGeneralModels = False
        bCategoryCompressors = False
        bCategorySeparators = False

        ' Only the resolved TypeName is inspected. A flag is never cleared inside the loop, so a
        ' category ends True if any one block matches. For example, a script with one HRSG, two
        ' Pump blocks and one block of an unlisted type leaves only bCategoryBoilersBurners and
        ' bCategoryPumps True. The unlisted type hits no Case and is skipped, since there is no
        ' Case Else.
        For Each f As Object In AllFullBlockNamesByScript
            Select Case oASF.resolve(f).TypeName
                ' Several type names share one flag, so a flag records only that the category is
                ' present, not which type matched or how many blocks did.
                Case "SteamHeader", "Stm_mix"
                    bCategorySteamHeaders = True
                Case "PowerHeader"
                    bCategoryPowerHeaders = True
                Case "FuelHeader"
                    bCategoryFuelHeaders = True
                Case "AirHeader", "Air_Mix"
                    bCategoryAirHeaders = True
                Case "FeedSteam"
                    bCategoryUtilitiesSuppliesSteamWater = True
                Case "FeedFuel"
                    bCategoryUtilitiesSuppliesFuel = True
                Case "FeedPower"
                    bCategoryUtilitiesSuppliesPower = True
                Case "FeedAir"
                    bCategoryUtilitiesSuppliesAir = True
                Case "DemandSteam"
                    bCategoryUtilitiesDemandsSteamWater = True
                Case "DemandFuel", "Dual_Fuel_Demand"
                    bCategoryUtilitiesDemandsFuel = True
                Case "DemandPower"
                    bCategoryUtilitiesDemandsPower = True
                Case "DemandAir"
                    bCategoryUtilitiesDemandsAir = True
                Case "Boiler", "DF_Boiler", "HRSG", "Burner", "Combustor"
                    bCategoryBoilersBurners = True
                Case "Stm_Turb", "MultiStageTurbine"
                    bCategorySteamTurbines = True
                Case "GasTurbine"
                    bCategoryGasTurbines = True
                Case "Deaerator"
                    bCategoryDeaerators = True
                Case "Desuperheater", "Stm_Valve", "Fuel_Valve", "Air_Valve"
                    bCategoryLetdownsDesuperheaters = True
                Case "Pump"
                    bCategoryPumps = True
                ' DriveList and PumpList belong to the switchable-drives category, not to pumps,
                ' so a script whose only pump-related block is a PumpList sets
                ' bCategorySwitchableDrives and leaves bCategoryPumps False.
                Case "DriveList", "PumpList"
                    bCategorySwitchableDrives = True
                ' The line continuation keeps all twelve heat-exchanger type names in a single
                ' Case, so any one of them sets bCategoryHeatExchangers.
                Case "AirAirExchanger", "AS_HeatEx", "Chiller", "Condenser", "Fuel_Vap", _
                    "Heater", "Heater_1", "WW_HeatEx", "SF_HeatEx", "AF_HeatEx", "FF_HeatEx", "Fuel_Heater"
                    bCategoryHeatExchangers = True
                Case "SteamEjector"
                    bCategorySteamEjectors = True
                Case "AirMultiplier", "FuelMultiplier", "PowerMultiplier", "SteamMultiplier"
                    bCategoryMultipliers = True
                Case "EmissionsChimney", "EmissionsNode", "NOXEstimator"
                    bCategoryEmissions = True
                Case "CircuitBreaker"
                    bCategoryPowerModels = True
                Case "GeneralModel"
                    bCategoryGeneralModels = True
                Case "Compressor"
                    bCategoryCompressors = True
                ' Both flash types count as separators; no case here sets bCategorySteamFlash.
                Case "Fuel_Flash", "Stm_Flash"
                    bCategorySeparators = True

            End Select
        Next

        ' Booleans are value types, so each Add stores the flag's value at this moment. Changing a
        ' flag after this block would not change its dictionary entry until the method runs again.
        Try
            ' If any Add in this block throws, the remaining Adds are skipped and the entries
            ' already added stay. Execution then goes on to ListDictionary after the message box.
            CategoryDictionary.Clear()
            CategoryDictionary.Add(sHeaders, bCategoryHeaders)
            CategoryDictionary.Add(sSteamHeaders, bCategorySteamHeaders)
            CategoryDictionary.Add(sPowerHeaders, bCategoryPowerHeaders)
            CategoryDictionary.Add(sFuelHeaders, bCategoryFuelHeaders)
            CategoryDictionary.Add(sAirHeaders, bCategoryAirHeaders)
            ' This flag is never set True in the loop, so this entry is always False.
            CategoryDictionary.Add(sUtilitiesSupplies, bCategoryUtilitiesSupplies) 'Not used
            CategoryDictionary.Add(sUtilitiesSuppliesSteamWater, bCategoryUtilitiesSuppliesSteamWater)
            CategoryDictionary.Add(sUtilitiesSuppliesFuel, bCategoryUtilitiesSuppliesFuel)
            CategoryDictionary.Add(sUtilitiesSuppliesPower, bCategoryUtilitiesSuppliesPower)
            CategoryDictionary.Add(sUtilitiesSuppliesAir, bCategoryUtilitiesSuppliesAir)
            CategoryDictionary.Add(sUtilitiesDemands, bCategoryUtilitiesDemands) 'Not used
            CategoryDictionary.Add(sUtilitiesDemandsSteamWater, bCategoryUtilitiesDemandsSteamWater)
            CategoryDictionary.Add(sUtilitiesDemandsFuel, bCategoryUtilitiesDemandsFuel)
            CategoryDictionary.Add(sUtilitiesDemandsPower, bCategoryUtilitiesDemandsPower)
            CategoryDictionary.Add(sUtilitiesDemandsAir, bCategoryUtilitiesDemandsAir)
            CategoryDictionary.Add(sBoilersBurners, bCategoryBoilersBurners)
            CategoryDictionary.Add(sSteamTurbines, bCategorySteamTurbines)
            CategoryDictionary.Add(sGasTurbines, bCategoryGasTurbines)
            CategoryDictionary.Add(sDeaerators, bCategoryDeaerators)
            CategoryDictionary.Add(sLetdownsDesuperheaters, bCategoryLetdownsDesuperheaters)
            CategoryDictionary.Add(sPumps, bCategoryPumps)
            CategoryDictionary.Add(sSwitchableDrives, bCategorySwitchableDrives)
            CategoryDictionary.Add(sHeatExchangers, bCategoryHeatExchangers)
            CategoryDictionary.Add(sSteamFlash, bCategorySteamFlash) 'Not used
            CategoryDictionary.Add(sSteamEjectors, bCategorySteamEjectors)
            CategoryDictionary.Add(sMultipliers, bCategoryMultipliers)
            CategoryDictionary.Add(sEmissions, bCategoryEmissions)
            CategoryDictionary.Add(sPowerModels, bCategoryPowerModels)
            CategoryDictionary.Add(sGeneralModels, bCategoryGeneralModels)
            CategoryDictionary.Add(sCompressors, bCategoryCompressors)
            CategoryDictionary.Add(sSeparators, bCategorySeparators)
        Catch ex As Exception
            ' The exception is reported and not rethrown, so the caller gets no sign that
            ' CategoryDictionary is incomplete.
            Dim sMsg As String = ex.Message + " In function GetCategory3Flags, CategoryDictionary"
            MsgBox("Unhandled exception: " & sMsg)
        End Try

        ' Unlike CategoryDictionary, this Clear sits outside the Try, so an exception thrown by
        ' Clear itself is not caught by the handler below.
        ListDictionary.Clear()
        Try
            ' The keys are the same category keys used in CategoryDictionary, so one key finds
            ' both whether a category is present and its matching List value.
            ListDictionary.Add(sHeaders, sHeadersList)
            ListDictionary.Add(sSteamHeaders, sSteamHeadersList)
            ListDictionary.Add(sPowerHeaders, sPowerHeadersList)
            ListDictionary.Add(sFuelHeaders, sFuelHeadersList)
            ListDictionary.Add(sAirHeaders, sAirHeadersList)
            ListDictionary.Add(sUtilitiesSupplies, sUtilitiesSuppliesList) 'Not used
            ListDictionary.Add(sUtilitiesSuppliesSteamWater, sUtilitiesSuppliesSteamWaterList)
            ListDictionary.Add(sUtilitiesSuppliesFuel, sUtilitiesSuppliesFuelList)
            ListDictionary.Add(sUtilitiesSuppliesPower, sUtilitiesSuppliesPowerList)
            ListDictionary.Add(sUtilitiesSuppliesAir, sUtilitiesSuppliesAirList)
            ListDictionary.Add(sUtilitiesDemands, sUtilitiesDemandsList) 'Not used
            ListDictionary.Add(sUtilitiesDemandsSteamWater, sUtilitiesDemandsSteamWaterList)
            ListDictionary.Add(sUtilitiesDemandsFuel, sUtilitiesDemandsFuelList)
            ListDictionary.Add(sUtilitiesDemandsPower, sUtilitiesDemandsPowerList)
            ListDictionary.Add(sUtilitiesDemandsAir, sUtilitiesDemandsAirList)
            ListDictionary.Add(sBoilersBurners, sBoilersBurnersList)
            ListDictionary.Add(sSteamTurbines, sSteamTurbinesList)
            ListDictionary.Add(sGasTurbines, sGasTurbinesList)
            ListDictionary.Add(sDeaerators, sDeaeratorsList)
            ListDictionary.Add(sLetdownsDesuperheaters, sLetdownsDesuperheatersList)
            ListDictionary.Add(sPumps, sPumpsList)
            ListDictionary.Add(sSwitchableDrives, sSwitchableDrivesList)
            ListDictionary.Add(sHeatExchangers, sHeatExchangersList) 'ok
            ' The steam-flash entry is added even though its flag never becomes True, which keeps
            ' the key sets of the two category tables identical.
            ListDictionary.Add(sSteamFlash, sSteamFlashList)
            ListDictionary.Add(sSteamEjectors, sSteamEjectorsList) 'ok
            ListDictionary.Add(sMultipliers, sMultipliersList) 'ok
            ListDictionary.Add(sEmissions, sEmissionsList) 'ok
            ListDictionary.Add(sPowerModels, sPowerModelsList)
            ListDictionary.Add(sGeneralModels, sGeneralModelsList)
            ListDictionary.Add(sCompressors, sCompressorsList)
            ListDictionary.Add(sSeparators, sSeparatorsList) 'ok
        Catch ex As Exception
            ' Like the handler above, this one only shows a message, so ListDictionary may end
            ' with fewer entries than CategoryDictionary.
            Dim sMsg As String = ex.Message + " In function GetCategory3Flags, ListDictionary "
            MsgBox("Unhandled exception: " & sMsg)
        End Try

        ' This table is keyed by block type, not by category. Every type name matched in the
        ' Select Case above has a key variable named after it here, including the valves, the
        ' extra heat exchangers and AirHeader that appear near the end.
        ModelVarDictionary.Clear()
        Try
            'assuming model names correspond to block property names VB6 used
            ModelVarDictionary.Add(sSteamHeader, sSteamHeaderVarList)
            ModelVarDictionary.Add(sStm_mix, sStm_mixVarList)
            ModelVarDictionary.Add(sPowerHeader, sPowerHeaderVarList)
            ModelVarDictionary.Add(sFuelHeader, sFuelHeaderVarList)
            ModelVarDictionary.Add(sAir_Mix, sAir_MixVarList)
            ModelVarDictionary.Add(sFeedAir, sFeedAirVarList)
            ModelVarDictionary.Add(sFeedFuel, sFeedFuelVarList)
            ModelVarDictionary.Add(sFeedPower, sFeedPowerVarList)
            ModelVarDictionary.Add(sFeedSteam, sFeedSteamVarList)
            ModelVarDictionary.Add(sDemandAir, sDemandAirVarList) 'ok
            ModelVarDictionary.Add(sDemandFuel, sDemandFuelVarList) 'ok
            ModelVarDictionary.Add(sDemandPower, sDemandPowerVarList) 'ok
            ModelVarDictionary.Add(sDemandSteam, sDemandSteamVarList) 'ok
            ModelVarDictionary.Add(sDual_Fuel_Demand, sDual_Fuel_DemandVarList) 'ok
            ModelVarDictionary.Add(sBoiler, sBoilerVarList) 'ok
            ModelVarDictionary.Add(sDF_Boiler, sDF_BoilerVarList) 'ok
            ModelVarDictionary.Add(sHRSG, sHRSGVarList) 'ok
            ModelVarDictionary.Add(sBurner, sBurnerVarList) 'ok
            ModelVarDictionary.Add(sCombustor, sCombustorVarList) 'ok
            ModelVarDictionary.Add(sStm_Turb, sStm_TurbVarList) 'ok
            ModelVarDictionary.Add(sMultiStageTurbine, sMultiStageTurbineVarList) 'ok
            ModelVarDictionary.Add(sGasTurbine, sGasTurbineVarList) 'ok
            ModelVarDictionary.Add(sDeaerator, sDeaeratorVarList) 'ok
            ModelVarDictionary.Add(sDesuperheater, sDesuperheaterVarList) 'ok
            ModelVarDictionary.Add(sStm_Valve, sStm_ValveVarList) 'ok
            ModelVarDictionary.Add(sPump, sPumpVarList) 'ok
            ModelVarDictionary.Add(sDriveList, sDriveListVarList) 'ok, see Notes1
            ModelVarDictionary.Add(sPumpList, sPumpListVarList) 'ok, see Notes1
            ModelVarDictionary.Add(sAirAirExchanger, sAirAirExchangerVarList) 'ok
            ModelVarDictionary.Add(sAs_HeatEx, sAs_HeatExVarList) 'ok
            ModelVarDictionary.Add(sChiller, sChillerVarList) 'ok
            ModelVarDictionary.Add(sCondenser, sCondenserVarList) 'ok
            ModelVarDictionary.Add(sFuel_Vap, sFuel_VapVarList) 'ok
            ModelVarDictionary.Add(sHeater, sHeaterVarList) 'ok
            ModelVarDictionary.Add(sHeater_1, sHeater_1VarList) 'ok
            ModelVarDictionary.Add(sWW_HeatEx, sWW_HeatExVarList) 'ok
            ModelVarDictionary.Add(sStm_Flash, sStm_FlashVarList) 'ok
            ModelVarDictionary.Add(sSteamEjector, sSteamEjectorVarList) 'ok
            ModelVarDictionary.Add(sAirMultiplier, sAirMultiplierVarList) 'ok
            ModelVarDictionary.Add(sFuelMultiplier, sFuelMultiplierVarList) 'ok
            ModelVarDictionary.Add(sPowerMultiplier, sPowerMultiplierVarList) 'ok
            ModelVarDictionary.Add(sSteamMultiplier, sSteamMultiplierVarList) 'ok
            ModelVarDictionary.Add(sEmissionsChimney, sEmissionsChimneyVarList) 'ok
            ModelVarDictionary.Add(sEmissionsNode, sEmissionsNodeVarList) 'ok
            ModelVarDictionary.Add(sNOXEstimator, sNOXEstimatorVarList) 'ok
            ModelVarDictionary.Add(sCircuitBreaker, sCircuitBreakerVarList) 'ok
            ModelVarDictionary.Add(sGeneralModel, sGeneralModelVarList) 'ok
            ModelVarDictionary.Add(sSF_HeatEx, sSF_HeatExVarList) 'ok
            ModelVarDictionary.Add(sAF_HeatEx, sAF_HeatExVarList) 'ok
            ModelVarDictionary.Add(sFF_HeatEx, sFF_HeatExVarList) 'ok
            ModelVarDictionary.Add(sFuel_Heater, sFuel_HeaterVarList) 'ok
            ModelVarDictionary.Add(sFuel_Valve, sFuel_ValveVarList) 'ok
            ModelVarDictionary.Add(sAir_Valve, sAir_ValveVarList) 'ok

            ' These three keys come after the rest, but order does not matter for lookup; only the
            ' key set does.
            ModelVarDictionary.Add(sCompressor, sCompressorVarList) 'ok
            ModelVarDictionary.Add(sFuel_Flash, sFuel_FlashVarList) 'ok
            ModelVarDictionary.Add(sAirHeader, sAirHeaderVarList) 'ok

        Catch ex As Exception
            ' A failure here leaves ModelVarDictionary with only the types added before the
            ' failing line. VectorVarDictionary and GeneralModelDictionary are still rebuilt
            ' afterwards.
            Dim sMsg As String = ex.Message + " In function GetCategory3Flags, ModelVarDictionary "
            MsgBox("Unhandled exception: " & sMsg)
        End Try
        ' Only MultiStageTurbine, DriveList and PumpList get an entry, one each naming their count
        ' variable. A lookup for any other type finds no key here.
        VectorVarDictionary.Clear()
        Try
            'note for aspen, the vector variable name is the same as the model name
            VectorVarDictionary.Add(sMultiStageTurbine, sMultiStageTurbinenStages) 'nStages
            VectorVarDictionary.Add(sDriveList, sDriveListNoDrives) 'no of Drives
            VectorVarDictionary.Add(sPumpList, sPumpListNoPumps) 'no of Pumps
        Catch ex As Exception
            ' The handler reports and continues, so GeneralModelDictionary is still rebuilt after
            ' a failure in this table.
            Dim sMsg As String = ex.Message + " In function GetCategory3Flags, VectorVarDictionary "
            MsgBox("Unhandled exception: " & sMsg)
        End Try

        ' Keys and values are string literals in which doubled quotes stand for one quote
        ' character. For example, the first key is the text SteamInTotal("SteamIn(*)") and its
        ' value is SteamInNotes("SteamIn(*)"). The (*) is kept literally and is not expanded here.
        GeneralModelDictionary.Clear()
        Try
            'key: model variable ; value : notes 
            GeneralModelDictionary.Add("SteamInTotal(""SteamIn(*)"")", "SteamInNotes(""SteamIn(*)"")")
            ' Each output port gets one key per field suffix (.F, .T, .P and .vf for steam), and
            ' all of them share one notes value. In this group four distinct keys all map to
            ' SteamOutNotes("SteamOut(*)").
            GeneralModelDictionary.Add("SteamOut(""SteamOut(*)"").F", "SteamOutNotes(""SteamOut(*)"")")
            GeneralModelDictionary.Add("SteamOut(""SteamOut(*)"").T", "SteamOutNotes(""SteamOut(*)"")")
            GeneralModelDictionary.Add("SteamOut(""SteamOut(*)"").P", "SteamOutNotes(""SteamOut(*)"")")
            GeneralModelDictionary.Add("SteamOut(""SteamOut(*)"").vf", "SteamOutNotes(""SteamOut(*)"")")

            ' The water entries follow the steam pattern but have no .vf field, so the water port
            ' has three output keys.
            GeneralModelDictionary.Add("WaterInTotal(""WaterIn(*)"")", "WaterInNotes(""WaterIn(*)"")")
            GeneralModelDictionary.Add("WaterOut(""WaterOut(*)"").F", "WaterOutNotes(""WaterOut(*)"")")
            GeneralModelDictionary.Add("WaterOut(""WaterOut(*)"").T", "WaterOutNotes(""WaterOut(*)"")")
            GeneralModelDictionary.Add("WaterOut(""WaterOut(*)"").P", "WaterOutNotes(""WaterOut(*)"")")

            GeneralModelDictionary.Add("FuelInTotal(""FuelIn(*)"")", "FuelInNotes(""FuelIn(*)"")")
            ' The mass and mole totals point at the same FuelIn notes as the plain fuel total.
            GeneralModelDictionary.Add("FuelInTotalMass(""FuelIn(*)"")", "FuelInNotes(""FuelIn(*)"")")
            GeneralModelDictionary.Add("FuelInTotalMoles(""FuelIn(*)"")", "FuelInNotes(""FuelIn(*)"")")
            ' The fuel outlet has the most fields, eight in all, from flow in three bases (F,
            ' F_mass, F_mol) to MW, NI, OD, SI and CI, and every one maps to
            ' FuelOutNotes("FuelOut(*)").
            GeneralModelDictionary.Add("FuelOut(""FuelOut(*)"").F", "FuelOutNotes(""FuelOut(*)"")")
            GeneralModelDictionary.Add("FuelOut(""FuelOut(*)"").F_mass", "FuelOutNotes(""FuelOut(*)"")")
            GeneralModelDictionary.Add("FuelOut(""FuelOut(*)"").F_mol", "FuelOutNotes(""FuelOut(*)"")")
            GeneralModelDictionary.Add("FuelOut(""FuelOut(*)"").MW", "FuelOutNotes(""FuelOut(*)"")")
            GeneralModelDictionary.Add("FuelOut(""FuelOut(*)"").NI", "FuelOutNotes(""FuelOut(*)"")")
            GeneralModelDictionary.Add("FuelOut(""FuelOut(*)"").OD", "FuelOutNotes(""FuelOut(*)"")")
            GeneralModelDictionary.Add("FuelOut(""FuelOut(*)"").SI", "FuelOutNotes(""FuelOut(*)"")")
            GeneralModelDictionary.Add("FuelOut(""FuelOut(*)"").CI", "FuelOutNotes(""FuelOut(*)"")")

            GeneralModelDictionary.Add("PowerInTotal(""PowerIn(*)"")", "PowerInNotes(""PowerIn(*)"")")
            ' The power outlet is read only through its .Power field, so it has a single output
            ' key.
            GeneralModelDictionary.Add("PowerOut(""PowerOut(*)"").Power", "PowerOutNotes(""PowerOut(*)"")")

            GeneralModelDictionary.Add("AirInTotal(""AirIn(*)"")", "AirInNotes(""AirIn(*)"")")
            ' The air outlet is keyed by mass flow, volumetric flow and temperature, all sharing
            ' AirOutNotes("AirOut(*)").
            GeneralModelDictionary.Add("AirOut(""AirOut(*)"").F", "AirOutNotes(""AirOut(*)"")")
            GeneralModelDictionary.Add("AirOut(""AirOut(*)"").F_vol", "AirOutNotes(""AirOut(*)"")")
            GeneralModelDictionary.Add("AirOut(""AirOut(*)"").T", "AirOutNotes(""AirOut(*)"")")

            ' The mixture property keys CVMix, MWMix and ODMix have no port suffix. They are tied
            ' to the fuel inlet's notes, the same value used by the FuelIn totals above.
            GeneralModelDictionary.Add("CVMix(""FuelIn(*)"")", "FuelInNotes(""FuelIn(*)"")")
            GeneralModelDictionary.Add("MWMix(""FuelIn(*)"")", "FuelInNotes(""FuelIn(*)"")")
            GeneralModelDictionary.Add("ODMix(""FuelIn(*)"")", "FuelInNotes(""FuelIn(*)"")")


        Catch ex As Exception
            ' This is the last table, so after a failure here the method simply returns, with
            ' GeneralModelDictionary holding only the keys added before the failing line.
            Dim sMsg As String = ex.Message + " In function GetCategory3Flags, GeneralModelDictionary "
            MsgBox("Unhandled exception: " & sMsg)
        End Try

    End Sub

#End Region

#Region "Methods - helper"


#End Region
End Class
