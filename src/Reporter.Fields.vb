' Holds the settings and lookup tables for one Reporter: which outputs to write, worksheet titles,
' page and indentation values, and, for each model type string, the lists of variable paths to
' report. The constructor sets only the three output switches. Every other field gets its value
' from its initializer, and VB runs field initializers in declaration order before the constructor
' body, which lets later fields such as msRef and SL be built from earlier ones. Sheet data
' follows one naming pattern: a title s<Name>, a flag bCategory<Name> and a model-type list
' s<Name>List, while CategoryDictionary and ListDictionary are typed to map a string key to a flag
' or to a list. Model types appear as exact strings repeated across the sm and s field groups, so
' renaming a type means changing every copy.
Imports System.Collections.Generic
Imports System.Xml
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Partial Public Class Reporter

    ''' <summary>
    ''' The optional parameters default to True, while the three fields below start as False. Field
    ''' initializers run first and these assignments then overwrite them, so New Reporter() turns on
    ''' all three outputs. Example: New Reporter(False) gives Excel off, HTML on and CSV on. The
    ''' fields are Friend, so code in the same assembly can still change them after construction.
    ''' </summary>
    Public Sub New(Optional ByVal bYesExcelReport As Boolean = True, Optional ByVal bYesHtmlReport As Boolean = True, Optional ByVal bYesCsvReport As Boolean = True)
        Me.bYesExcelReport = bYesExcelReport
        Me.bYesHtmlReport = bYesHtmlReport
        Me.bYesCsvReport = bYesCsvReport

    End Sub

    ''' <summary>
    ''' The same value is set for every instance, because no constructor parameter reaches it.
    ''' </summary>
    Private mSigFig As Integer = 6 ' To show maximum of 6 significant figure
    Private msTitleVariable As String = "" 'To show variable title 
    ''' <summary>
    ''' The title, headers-transform and UOM flags start True and bYesVariableName starts False. The
    ''' constructor sets none of them, so each new Reporter begins with these values.
    ''' </summary>
    Private bYesTitle As Boolean = True
    Private bYesVariableName As Boolean = False
    Private bYesHeadersTransform As Boolean = True 'Add new headers as given in ListDictionary
    Private bYesUOMCol As Boolean = True 'Cal add UOM column

    ''' <summary>
    ''' The constructor above assigns all three of these from its parameters, whose defaults are
    ''' True. These False values are therefore replaced whenever that constructor runs.
    ''' </summary>
    Friend bYesExcelReport As Boolean = False
    Friend bYesHtmlReport As Boolean = False
    Friend bYesCsvReport As Boolean = False


    'new link from each page to TOC
    Private msCellValBack As String = "Back to Table of Contents"
    ''' <summary>
    ''' msRef below concatenates this value once, during field initialization. Assigning msLinkName
    ''' later does not change msRef.
    ''' </summary>
    Private msLinkName As String = "Content"
    ''' <summary>
    ''' This evaluates to ss:HRef="#'Content'!A1" with a leading space, which is an ss:HRef
    ''' attribute in the XML Spreadsheet format. It points at cell A1 of the sheet named in
    ''' msLinkName, and the single quotes keep a sheet name that contains spaces valid as an Excel
    ''' reference. It works only because msLinkName is declared above it. If it were declared first,
    ''' the concatenation would see Nothing and the sheet name would be empty.
    ''' </summary>
    Private msRef As String = " ss:HRef=" & Chr(34) & "#'" & msLinkName & "'!A1" & Chr(34)

    'new col for block show common Unit (1st valid unit in col)
    Private msUnit As String = "Unit"

    'Page Break =36 total lines including the table header
    Private bYesPages As Boolean = True 'Set to false to avoid page breaks
    ''' <summary>
    ''' This counter is per instance and starts at 0. Two reports written with the same Reporter
    ''' share it unless it is reset between them.
    ''' </summary>
    Private miPageNum As Integer = 0 'Keeps a track of current page num
    Private bPageInBlock As Boolean = False 'Indicate if current page is in block table or not
    ''' <summary>
    ''' This is an instance field rather than a constant, so the page length can be changed at run
    ''' time. It is the only page-length value declared here.
    ''' </summary>
    Private miNumOfPageLines As Integer = 36
    ''' <summary>
    ''' msblkType and msblkName are separate from msBlockName and msBlockType further down. Each
    ''' pair holds its own value, and all four start empty.
    ''' </summary>
    Private msblkType As String = ""
    Private msblkName As String = ""
    Private msLineCount As Integer = 0 'current line num in page

    ''' <summary>
    ''' These two are independent of bYesExcelReport and bYesHtmlReport above. The constructor does
    ''' not set them, so both start False.
    ''' </summary>
    Private bYesExcelXml As Boolean = False 'Check if output is xmlss type for Excel use
    Private bYesHtmlXml As Boolean = False 'Check if output is html type for browsers
    ''' <summary>
    ''' This is a separate field from bCategoryOverallStreamWaterBalance in the WorksheetNames
    ''' region. Both start False, and setting one does not set the other.
    ''' </summary>
    Private bYesCategoryOverallStreamWaterBalance As Boolean = False

    Private bfMsgTwice As Boolean = False
    ''' <summary>
    ''' The four Overall fields start empty or at zero in each new instance. Values stored in them
    ''' stay there until they are overwritten.
    ''' </summary>
    Private msVariableOverall As String = ""
    Private msValueOverall As String = ""
    Private msUnitOverall As String = ""
    Private miIndOverall As Integer = 0
    Private msCategory As String = ""

    Private msBlockName As String = ""
    Private msHierarchy As String = ""
    Private msBlockType As String = ""

    ''' <summary>
    ''' These are default base names for the outputs. They contain no directory or file extension,
    ''' and sfReportExcelXLSX starts empty.
    ''' </summary>
    Private sfReportCSV As String = "Report"
    Private sfReportExcelXML As String = "ReportExcel"
    Private sfReportExcelXLSX As String = "" ' only use in excel automation ver not xml ver
    Private sfReportHTMLXML As String = "HTML"
    ''' <summary>
    ''' Starts empty, like the file path fields in the XMLVariables region.
    ''' </summary>
    Private sAUFName As String = ""


#Region "WorksheetNames"

    ''' <summary>
    ''' The report title has no bCategory flag and no model-type list, unlike the sheet names from
    ''' sModelInputSummary down.
    ''' </summary>
    Private sReportTitle As String = "Aspen Utilities Solution Report"
    ''' <summary>
    ''' The table of contents also has no bCategory flag. The hyperlink built in msRef targets the
    ''' sheet named by msLinkName, not this string.
    ''' </summary>
    Private sTableOfContents As String = "Table of Contents"
    ''' <summary>
    ''' Every name from here to sSeparators has a bCategory flag with the same suffix in the block
    ''' below. It also has a list with that suffix plus List, such as sModelInputSummaryList,
    ''' sOverallStreamWaterBalanceList and sHeadersList. A new sheet that follows this pattern needs
    ''' all three.
    ''' </summary>
    Private sModelInputSummary As String = "Model Input Summary"
    Private sOverallStreamWaterBalance As String = "Overall Steam-Water Balance"
    Private sHeaders As String = "Headers"
    ''' <summary>
    ''' This field and the names below it through sSeparators have no As clause. As class fields
    ''' they are therefore typed Object, each holding a String, unlike the String-typed names above.
    ''' </summary>
    Private sSteamHeaders = "Steam-Water Headers"
    Private sPowerHeaders = "Power Headers"
    Private sFuelHeaders = "Fuel Headers"
    Private sAirHeaders = "Air Headers"
    Private sUtilitiesSupplies = "Utilities Supplies"
    Private sUtilitiesSuppliesSteamWater = "Steam-Water Supplies"
    Private sUtilitiesSuppliesFuel = "Fuel Supplies"
    Private sUtilitiesSuppliesPower = "Power Supplies"
    Private sUtilitiesSuppliesAir = "Air Supplies"
    Private sUtilitiesDemands = "Utilities Demands"
    Private sUtilitiesDemandsSteamWater = "Steam-Water Demands"
    Private sUtilitiesDemandsFuel = "Fuel Demands"
    Private sUtilitiesDemandsPower = "Power Demands"
    Private sUtilitiesDemandsAir = "Air Demands"
    Private sBoilersBurners = "Boilers-Burners"
    Private sSteamTurbines = "Steam Turbines"
    Private sGasTurbines = "Gas Turbines"
    Private sDeaerators = "Deaerators"
    ''' <summary>
    ''' The title reads Valves-Desuperheaters. Its model list, sLetdownsDesuperheatersList, groups
    ''' Desuperheater, Stm_Valve, Fuel_Valve and Air_Valve.
    ''' </summary>
    Private sLetdownsDesuperheaters = "Valves-Desuperheaters"
    Private sPumps = "Pumps"
    Private sSwitchableDrives = "Switchable drives"
    Private sHeatExchangers = "Heat Exchangers"
    Private sSteamFlash = "Steam Flash"
    Private sSteamEjectors = "Steam Ejectors"
    Private sMultipliers = "Multipliers"
    Private sEmissions = "Emissions"
    Private sPowerModels = "Power Models"
    Private sGeneralModels = "General Models"
    Private sCompressors = "Compressors"
    Private sSeparators = "Separators"

    'Category sheets needed
    Private bCategoryModelInputSummary As Boolean = False
    ''' <summary>
    ''' All category flags start False. Each one is a Boolean value type, so putting a flag into
    ''' CategoryDictionary stores its value at that moment. A later change to the field does not
    ''' update the dictionary entry, and a change to the entry does not update the field.
    ''' </summary>
    Private bCategoryOverallStreamWaterBalance As Boolean = False
    ''' <summary>
    ''' Headers is the parent of the four header flags that follow. UtilitiesSupplies and
    ''' UtilitiesDemands below each have four sub-flags in the same way.
    ''' </summary>
    Private bCategoryHeaders As Boolean = False
    Private bCategorySteamHeaders As Boolean = False
    Private bCategoryFuelHeaders As Boolean = False
    Private bCategoryPowerHeaders As Boolean = False
    Private bCategoryAirHeaders As Boolean = False
    Private bCategoryUtilitiesSupplies As Boolean = False
    Private bCategoryUtilitiesSuppliesSteamWater As Boolean = False
    Private bCategoryUtilitiesSuppliesFuel As Boolean = False
    Private bCategoryUtilitiesSuppliesPower As Boolean = False
    Private bCategoryUtilitiesSuppliesAir As Boolean = False
    Private bCategoryUtilitiesDemands As Boolean = False
    Private bCategoryUtilitiesDemandsSteamWater As Boolean = False
    Private bCategoryUtilitiesDemandsFuel As Boolean = False
    Private bCategoryUtilitiesDemandsPower As Boolean = False
    Private bCategoryUtilitiesDemandsAir As Boolean = False
    Private bCategoryBoilersBurners As Boolean = False
    Private bCategorySteamTurbines As Boolean = False
    Private bCategoryGasTurbines As Boolean = False
    Private bCategoryDeaerators As Boolean = False
    Private bCategoryLetdownsDesuperheaters As Boolean = False
    Private bCategoryPumps As Boolean = False
    Private bCategorySwitchableDrives As Boolean = False
    Private bCategoryHeatExchangers As Boolean = False
    Private bCategorySteamFlash As Boolean = False
    Private bCategorySteamEjectors As Boolean = False
    Private bCategoryMultipliers As Boolean = False
    Private bCategoryEmissions As Boolean = False
    Private bCategoryPowerModels As Boolean = False
    Private bCategoryGeneralModels As Boolean = False
    Private bCategoryCompressors As Boolean = False
    Private bCategorySeparators As Boolean = False

    'Dictionary to hold all booleans with sheetname as key
    Private CategoryDictionary As New Dictionary(Of String, Boolean)

    'Dictionary to hold ListNames list as value with KeyName as Key string
    Private ListDictionary As New Dictionary(Of String, List(Of String))

#End Region

#Region "SustReportSheetNames"
    'List to hold excel tabs in report to be written
    Private sExcelTabList As List(Of String) = New List(Of String)

    ''' <summary>
    ''' These model type strings are matched exactly. Each entry has an sm field holding the same
    ''' text and an sm&lt;Type&gt;VarList below; for example, Boiler pairs with smBoiler and
    ''' smBoilerVarList. SF_HeatEx, AF_HeatEx, FF_HeatEx, Fuel_Heater, Fuel_Valve, Air_Valve,
    ''' Compressor, Fuel_Flash and AirHeader also have sm fields and lists below, but they do not
    ''' appear in this list.
    ''' </summary>
    Private sModelInputSummaryList As List(Of String) = New List(Of String)(New String() {
    "DemandFuel", "DemandPower", "DemandSteam", "DemandAir",
    "SteamHeader", "FuelHeader", "PowerHeader",
    "Boiler", "DF_Boiler", "HRSG", "Stm_Turb", "MultiStageTurbine", "GasTurbine", "Deaerator", "Desuperheater", "Stm_Flash", "SteamEjector", "Pump", "DriveList", "PumpList", "AirAirExchanger", "AS_HeatEx", "WW_HeatEx", "Chiller", "Fuel_Vap", "Condenser", "Heater", "Heater_1", "Stm_Valve",
     "AirMultiplier", "FuelMultiplier", "PowerMultiplier", "SteamMultiplier",
     "EmissionsNode", "EmissionsChimney", "NOXEstimator", "CircuitBreaker",
     "Stm_Mix", "Air_Mix", "FeedAir", "FeedFuel", "FeedPower", "FeedSteam", "Dual_Fuel_Demand", "Burner", "Combustor", "GeneralModel"})

    ''' <summary>
    ''' Each sm string field holds the same text as its list entry. The field name and the stored
    ''' text can differ in case or spelling: smDeSuperheater holds Desuperheater, and smWW_Heatx
    ''' holds WW_HeatEx. Comparisons therefore depend on the value, not on the field name.
    ''' </summary>
    Private smDemandFuel As String = "DemandFuel"
    Private smDemandPower As String = "DemandPower"
    Private smDemandSteam As String = "DemandSteam"
    Private smDemandAir As String = "DemandAir"

    Private smSteamHeader As String = "SteamHeader"
    Private smFuelHeader As String = "FuelHeader"
    Private smPowerHeader As String = "PowerHeader"
    Private smBoiler As String = "Boiler"
    Private smDF_Boiler As String = "DF_Boiler"
    Private smHRSG As String = "HRSG"
    Private smStm_Turb As String = "Stm_Turb"
    Private smMultiStageTurbine As String = "MultiStageTurbine"
    Private smGasTurbine As String = "GasTurbine"
    Private smDeaerator As String = "Deaerator"
    Private smDeSuperheater As String = "Desuperheater"
    Private smStm_Flash As String = "Stm_Flash"
    Private smSteamEjector As String = "SteamEjector"
    Private smPump As String = "Pump"
    Private smDriveList As String = "DriveList"
    Private smPumpList As String = "PumpList"

    Private smAirAirExchanger As String = "AirAirExchanger"
    Private smAs_HeatEx As String = "AS_HeatEx"
    Private smWW_Heatx As String = "WW_HeatEx"
    Private smChiller As String = "Chiller"
    Private smFuel_Vap As String = "Fuel_Vap"
    Private smCondenser As String = "Condenser"
    Private smHeater As String = "Heater"
    Private smHeater_1 As String = "Heater_1"

    Private smStm_Valve As String = "Stm_Valve"

    Private smAirMultiplier As String = "AirMultiplier"
    Private smFuelMultiplier As String = "FuelMultiplier"
    Private smPowerMultiplier As String = "PowerMultiplier"
    Private smSteamMultiplier As String = "SteamMultiplier"
    Private smEmissionsNode As String = "EmissionsNode"
    Private smEmissionsChimney As String = "EmissionsChimney"
    Private smNOXEstimator As String = "NOXEstimator"

    Private smCircuitBreaker As String = "CircuitBreaker"
    Private smStm_Mix As String = "Stm_Mix"
    Private smAir_Mix As String = "Air_Mix"
    Private smFeedAir As String = "FeedAir"
    Private smFeedFuel As String = "FeedFuel"
    Private smFeedPower As String = "FeedPower"
    Private smFeedSteam As String = "FeedSteam"
    Private smDual_Fuel_Demand As String = "Dual_Fuel_Demand"
    Private smBurner As String = "Burner"
    Private smCombustor As String = "Combustor"
    Private smGeneralModel As String = "GeneralModel"

    ''' <summary>
    ''' Each of these types also has an s field and an s&lt;Type&gt;VarList in the SheetNames region
    ''' with the same text. For example, smSF_HeatEx and sSF_HeatEx both hold SF_HeatEx.
    ''' </summary>
    Private smSF_HeatEx As String = "SF_HeatEx"
    Private smAF_HeatEx As String = "AF_HeatEx"
    Private smFF_HeatEx As String = "FF_HeatEx"
    Private smFuel_Heater As String = "Fuel_Heater"
    Private smFuel_Valve As String = "Fuel_Valve"
    Private smAir_Valve As String = "Air_Valve"
    Private smCompressor As String = "Compressor"
    Private smFuel_Flash As String = "Fuel_Flash"

    Private smAirHeader As String = "AirHeader"


    'VarsList
    Private smDemandFuelVarList As List(Of String) = New List(Of String)(New String() {"Fuelin(" & Chr(34) & "FuelIn1" & Chr(34) & ").F"})
    ''' <summary>
    ''' Each entry is a variable path built with Chr(34) for the inner double quotes, so this one
    ''' reads PowerIn("PowerIn1").Power. That is a port name, a quoted stream name in parentheses,
    ''' then an attribute after the dot. Plain entries such as Tout have no port part.
    ''' </summary>
    Private smDemandPowerVarList As List(Of String) = New List(Of String)(New String() {"PowerIn(" & Chr(34) & "PowerIn1" & Chr(34) & ").Power"})
    Private smDemandSteamVarList As List(Of String) = New List(Of String)(New String() {"SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").F"})
    Private smDemandAirVarList As List(Of String) = New List(Of String)(New String() {"AirIn(" & Chr(34) & "AirIn1" & Chr(34) & ").F"})

    ''' <summary>
    ''' This list has six entries. The sheet-side sSteamHeaderVarList further down is longer and
    ''' adds Connection(*) paths that are not in this list.
    ''' </summary>
    Private smSteamHeaderVarList As List(Of String) = New List(Of String)(New String() {"Tout", "Pout", "Qloss", "Pdrop", "FBlowSteam", "Fimbalance"})
    Private smFuelHeaderVarList As List(Of String) = New List(Of String)(New String() {"Tout", "Pout", "vfout", "Qloss", "Pdrop", "Fimbalance"})
    Private smPowerHeaderVarList As List(Of String) = New List(Of String)(New String() {"PowerImbalance"})

    ''' <summary>
    ''' A List(Of String) keeps its entries in the order written. The Boiler and DF_Boiler lists
    ''' differ only where Boiler has ConstEff and DF_Boiler has Ffuel_1 and Ffuel_2.
    ''' </summary>
    Private smBoilerVarList As List(Of String) = New List(Of String)(New String() {"OperationalStatus", "SteamOut(" & Chr(34) & "VHPSteam" & Chr(34) & ").F", "ConstEff", "Tboiler", "Qloss", "O2out", "Pdrop_gen", "Pdrop_SH", "BD_Rate", "Tfluegas", "PerFact"})
    Private smDF_BoilerVarList As List(Of String) = New List(Of String)(New String() {"OperationalStatus", "SteamOut(" & Chr(34) & "VHPSteam" & Chr(34) & ").F", "Ffuel_1", "Ffuel_2", "Tboiler", "Qloss", "O2out", "Pdrop_gen", "Pdrop_SH", "BD_Rate", "Tfluegas", "PerFact"})
    Private smHRSGVarList As List(Of String) = New List(Of String)(New String() {"OperationalStatus", "SteamOut(" & Chr(34) & "VHPSteam" & Chr(34) & ").F", "Tstmout", "Qloss", "O2out", "Pdrop_gen", "Pdrop_SH", "BD_Rate", "Tfluegas"})
    Private smStm_TurbVarList As List(Of String) = New List(Of String)(New String() {"PowerOut(" & Chr(34) & "PowerOut1" & Chr(34) & ").Power", "SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").F", "Pout", "Tout", "ConstEff", "PerFact"})
    ''' <summary>
    ''' Entries ending in (*) and the quoted names Extr* and Ind* store a literal asterisk as part
    ''' of the string. The first entry, nStages, is the same text as smMultiStageTurbinenStages on
    ''' the next line.
    ''' </summary>
    Private smMultiStageTurbineVarList As List(Of String) = New List(Of String)(New String() {"nStages", "InterStageType(*)", "PowerOut(" & Chr(34) & "PowerOut1" & Chr(34) & ").Power", "sPout(*)", "sTout(*)", "SteamOut(" & Chr(34) & "Extr*" & Chr(34) & ").F", "SteamIn(" & Chr(34) & "Ind*" & Chr(34) & ").F", "SteamOut(" & Chr(34) & "Passout" & Chr(34) & ").F", "ConstEff(*)", "StagePerFact(*)", "PerFact"})
    Private smMultiStageTurbinenStages As String = "nStages"

    Private smGasTurbineVarList As List(Of String) = New List(Of String)(New String() {"OperationalStatus", "PowerOut(" & Chr(34) & "PowerOut1" & Chr(34) & ").Power", "TAirIn", "Humidity", "PerformanceCorrection", "AugmentationFactor", "PerFact"})
    Private smDeaeratorVarList As List(Of String) = New List(Of String)(New String() {"OperationalStatus", "Pdeaer", "VR", "BlowSteam(" & Chr(34) & "BlowSteam1" & Chr(34) & ").F"})
    Private smDeSuperheaterVarList As List(Of String) = New List(Of String)(New String() {"SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").F", "Psout", "Tsout"})
    Private smStm_FlashVarList As List(Of String) = New List(Of String)(New String() {"Tflash", "Pflash"})
    Private smSteamEjectorVarList As List(Of String) = New List(Of String)(New String() {"EntrainmentRatio", "SteamOut(" & Chr(34) & "IPSteamOut" & Chr(34) & ").P"})
    Private smPumpVarList As List(Of String) = New List(Of String)(New String() {"Power", "ConstEff", "Pout", "PerFact"})
    ''' <summary>
    ''' The entries mix (*) names with paths quoted on the SteamOut1 stream. The wrapped second line
    ''' is still part of the same array literal.
    ''' </summary>
    Private smDriveListVarList As List(Of String) = New List(Of String)(New String() {"DriveName(*)", "DriveOption(*)", "DriveState(*)", "SteamOut(" & Chr(34) & "SteamOut1" & Chr(34) & ").F", "Psout(" & Chr(34) & "SteamOut1" & Chr(34) & ")", "Tsout(" & Chr(34) & "SteamOut1" & Chr(34) & ")",
                                                                    "ShaftWork(*)", "RecirculationWork"})
    ''' <summary>
    ''' NoDrives is not an entry of smDriveListVarList, and NoPumps below is not in
    ''' smPumpListVarList; both are kept as separate fields. By contrast, nStages is also the first
    ''' entry of smMultiStageTurbineVarList.
    ''' </summary>
    Private smDriveListNoDrives As String = "NoDrives"

    Private smPumpListVarList As List(Of String) = New List(Of String)(New String() {"PumpName(*)", "PumpOption(*)", "PowerRequired(*)", "Psout", "PowerSupply(*)"})
    Private smPumpListNoPumps As String = "NoPumps"

    Private smAirAirExchangerVarList As List(Of String) = New List(Of String)(New String() {"Duty", "THotAirIn", "THotAirOut", "TColdAirIn", "TColdAirOut", "UA"})
    Private smAs_HeatExVarList As List(Of String) = New List(Of String)(New String() {"Duty", "Fain", "Tain", "Fwin", "Pwin", "Twin", "DelPs", "Psout", "Tsout", "VFsout"})
    Private smWW_HeatxVarList As List(Of String) = New List(Of String)(New String() {"Duty", "Thwin", "Thwout", "Tcwout", "Tcwin", "DelPcw", "DelPhw", "Vfcwout", "Vfhwout"})
    Private smChillerVarList As List(Of String) = New List(Of String)(New String() {"PowFact", "StmFact", "Tairout", "DelP", "Twout"})

    Private smFuel_VapVarList As List(Of String) = New List(Of String)(New String() {"Duty", "VapFact", "Ffin_mass", "Ffin", "DelP"})
    Private smCondenserVarList As List(Of String) = New List(Of String)(New String() {"Delp"})
    Private smHeaterVarList As List(Of String) = New List(Of String)(New String() {"Duty", "Fsin", "DelP"})

    Private smHeater_1VarList As List(Of String) = New List(Of String)(New String() {"WaterOut(" & Chr(34) & "WaterOut1" & Chr(34) & ").T", "Fsin", "DelP"})

    Private smStm_ValveVarList As List(Of String) = New List(Of String)(New String() {"SteamOut(" & Chr(34) & "SteamOut1" & Chr(34) & ").F", "Pdrop", "Psout"})

    ''' <summary>
    ''' The four multiplier lists are separate List instances that each hold the single entry
    ''' Multiplier. Changing one does not change the others.
    ''' </summary>
    Private smAirMultiplierVarList As List(Of String) = New List(Of String)(New String() {"Multiplier"})
    Private smFuelMultiplierVarList As List(Of String) = New List(Of String)(New String() {"Multiplier"})
    Private smPowerMultiplierVarList As List(Of String) = New List(Of String)(New String() {"Multiplier"})
    Private smSteamMultiplierVarList As List(Of String) = New List(Of String)(New String() {"Multiplier"})

    Private smEmissionsNodeVarList As List(Of String) = New List(Of String)(New String() {"RemainingTime", "PastCO2Prod", "PastSOXProd", "PastNOXProd"})
    ''' <summary>
    ''' This list holds one element, the empty string, so its Count is 1, not 0, and a loop over it
    ''' runs once. The same is true of smNOXEstimatorVarList, smStm_MixVarList and smAir_MixVarList.
    ''' </summary>
    Private smEmissionsChimneyVarList As List(Of String) = New List(Of String)(New String() {""})
    Private smNOXEstimatorVarList As List(Of String) = New List(Of String)(New String() {""})
    Private smCircuitBreakerVarList As List(Of String) = New List(Of String)(New String() {"OperationalStatus", "Multiplier", "kV"})
    Private smStm_MixVarList As List(Of String) = New List(Of String)(New String() {""})
    Private smAir_MixVarList As List(Of String) = New List(Of String)(New String() {""})
    Private smFeedAirVarList As List(Of String) = New List(Of String)(New String() {"Pout", "Tout", "AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").F"})
    Private smFeedFuelVarList As List(Of String) = New List(Of String)(New String() {"FuelOut(" & Chr(34) & "FuelOut1" & Chr(34) & ").F", "Pout", "Tout", "vfout", "MWOut", "CVOut", "OD"})

    Private smFeedPowerVarList As List(Of String) = New List(Of String)(New String() {"PowerOut(" & Chr(34) & "PowerOut1" & Chr(34) & ").Power"})
    Private smFeedSteamVarList As List(Of String) = New List(Of String)(New String() {"Pout", "Tout", "SteamOut(" & Chr(34) & "SteamOut1" & Chr(34) & ").F"})
    Private smDual_Fuel_DemandVarList As List(Of String) = New List(Of String)(New String() {"FuelIn(" & Chr(34) & "FuelIn1" & Chr(34) & ").F", "FuelIn(" & Chr(34) & "FuelIn2" & Chr(34) & ").F"})
    Private smBurnerVarList As List(Of String) = New List(Of String)(New String() {"NFuelIn", "Nburners", "BurnersinGroup(*)", "BurnerOn(*)", "FuelToBurners(*)"})
    Private smCombustorVarList As List(Of String) = New List(Of String)(New String() {"FuelIn(" & Chr(34) & "FuelIn1" & Chr(34) & ").F"})
    ''' <summary>
    ''' Every entry quotes a wildcard port name inside the outer parentheses, for example
    ''' SteamOut("SteamOut(*)").F. sGeneralModelVarList in the SheetNames region holds the same
    ''' entries in the same order, but as a separate list.
    ''' </summary>
    Private smGeneralModelVarList As List(Of String) = New List(Of String)(New String() {"SteamInTotal(" & Chr(34) & "SteamIn(*)" & Chr(34) & ")",
"SteamOut(" & Chr(34) & "SteamOut(*)" & Chr(34) & ").F",
"SteamOut(" & Chr(34) & "SteamOut(*)" & Chr(34) & ").P",
"SteamOut(" & Chr(34) & "SteamOut(*)" & Chr(34) & ").T",
"SteamOut(" & Chr(34) & "SteamOut(*)" & Chr(34) & ").vf",
"WaterInTotal(" & Chr(34) & "WaterIn(*)" & Chr(34) & ")",
"WaterOut(" & Chr(34) & "WaterOut(*)" & Chr(34) & ").F",
"WaterOut(" & Chr(34) & "WaterOut(*)" & Chr(34) & ").P",
"WaterOut(" & Chr(34) & "WaterOut(*)" & Chr(34) & ").T",
"FuelInTotal(" & Chr(34) & "FuelIn(*)" & Chr(34) & ")",
"FuelInTotalMass(" & Chr(34) & "FuelIn(*)" & Chr(34) & ")",
"FuelInTotalMoles(" & Chr(34) & "FuelIn(*)" & Chr(34) & ")",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").F",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").F_mass",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").F_mol",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").MW",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").NI",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").OD",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").SI",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").CI",
"CVMix(" & Chr(34) & "FuelIn(*)" & Chr(34) & ")",
"MWMix(" & Chr(34) & "FuelIn(*)" & Chr(34) & ")",
"ODMix(" & Chr(34) & "FuelIn(*)" & Chr(34) & ")",
"PowerInTotal(" & Chr(34) & "PowerIn(*)" & Chr(34) & ")",
"PowerOut(" & Chr(34) & "PowerOut(*)" & Chr(34) & ").Power",
"AirInTotal(" & Chr(34) & "AirIn(*)" & Chr(34) & ")",
"AirOut(" & Chr(34) & "AirOut(*)" & Chr(34) & ").F",
"AirOut(" & Chr(34) & "AirOut(*)" & Chr(34) & ").F_vol",
"AirOut(" & Chr(34) & "AirOut(*)" & Chr(34) & ").T"})

    ''' <summary>
    ''' The SF, AF and FF heat exchanger lists share Duty, UA, U, Area and LMTD as their first five
    ''' entries.
    ''' </summary>
    Private smSF_HeatExVarList As List(Of String) = New List(Of String)(New String() {"Duty", "UA", "U", "Area", "LMTD", "Tsout", "Vfsout", "Tfuelout", "vffuelout", "Pdrop_Steam", "Pdrop_Fuel"})
    Private smAF_HeatExVarList As List(Of String) = New List(Of String)(New String() {"Duty", "UA", "U", "Area", "LMTD", "Tairout", "Tfuelout", "vfout", "DelPa", "DelPf"})
    Private smFF_HeatExVarList As List(Of String) = New List(Of String)(New String() {"Duty", "UA", "U", "Area", "LMTD", "TColdout", "vfColdout", "THotout", "vfHotout", "Pdrop_Cold", "Pdrop_Hot"})
    Private smFuel_HeaterVarList As List(Of String) = New List(Of String)(New String() {"Duty", "Pout", "Tout", "vfout", "DelP"})
    Private smFuel_ValveVarList As List(Of String) = New List(Of String)(New String() {"Fin", "Pout"})
    Private smAir_ValveVarList As List(Of String) = New List(Of String)(New String() {"Pdrop", "Pout"})
    Private smCompressorVarList As List(Of String) = New List(Of String)(New String() {"Efficiency", "ConstEff", "Pout", "Perfact"})
    Private smFuel_FlashVarList As List(Of String) = New List(Of String)(New String() {"Pdrop", "Qloss", "Pout", "Tout", "vfout"})

    Private smAirHeaderVarList As List(Of String) = New List(Of String)(New String() {"Pdrop", "Qloss", "Pout", "Tout", "Fimbalance"})

    ''' <summary>
    ''' This Public dictionary is separate from ModelVarDictionary in the VariableList region. Both
    ''' have the same type and start empty, so entries added to one are not visible in the other.
    ''' Like every Dictionary(Of String, …) here, it compares keys with the default ordinal,
    ''' case-sensitive comparer, and Add with a key already present throws ArgumentException.
    ''' </summary>
    Public mModelVarDictionary As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' This Private dictionary is separate from the Public VectorVarDictionary further down. Both
    ''' map String to String and start empty.
    ''' </summary>
    Private mVectorVarDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String)

    ''' <summary>
    ''' Both Public lists start empty. The fields are not ReadOnly, so callers can replace a list
    ''' object itself as well as change its contents.
    ''' </summary>
    Public smModelList As New List(Of String)
    Public smModelObjList As New List(Of Object)
#End Region

#Region "OverallStreamWaterBalance"
    'Overall stream water balance variables
    Private sOverallStreamWaterBalanceList As List(Of String) = New List(Of String)(New String() {"FeedSteam", "Boiler", "HRSG", "DF_Boiler", "SteamHeader", "DemandSteam"})
    ''' <summary>
    ''' There are five labels for the overall balance. Each pairs, through its shared name part,
    ''' with a model-type list and a variable path below; for example, Boiler Blowdown goes with
    ''' BoilerBlowdownModelList and sBoilerBlowdownVariable.
    ''' </summary>
    Private sWaterMakeup As String = "Water Makeup"
    Private sBoilerBlowdown As String = "Boiler Blowdown"
    Private sSteamVent As String = "Steam Vent"
    Private sSteamLeaking As String = "Steam Leaking"
    Private sSteamHeaderWaterBlowdown As String = "Steam Header Water Blowdown"

    ' Variables to hold the object of modellist when enountered in WriteEchoVar
    Private sWaterMakeupModelList As List(Of String) = New List(Of String)(New String() {"FeedSteam"})
    ''' <summary>
    ''' This label has three model types. Its object lists below are split into one per type
    ''' (Boiler, HRSG and DF_Boiler), while each other label has a single object list.
    ''' </summary>
    Private BoilerBlowdownModelList As List(Of String) = New List(Of String)(New String() {"Boiler", "HRSG", "DF_Boiler"})
    ''' <summary>
    ''' SteamHeader is in both SteamVentModelList and SteamHeaderWaterBlowdownModelList, so one
    ''' model type feeds two labels, each read through a different variable path.
    ''' </summary>
    Private SteamVentModelList As List(Of String) = New List(Of String)(New String() {"SteamHeader"})
    Private SteamHeaderWaterBlowdownModelList As List(Of String) = New List(Of String)(New String() {"SteamHeader"})
    ''' <summary>
    ''' Together, the five model lists cover exactly the six types in
    ''' sOverallStreamWaterBalanceList, with SteamHeader shared by two of them.
    ''' </summary>
    Private SteamLeakingModelList As List(Of String) = New List(Of String)(New String() {"DemandSteam"})

    ''' <summary>
    ''' All seven object lists start empty. They are typed Object, so any value can be added without
    ''' a compile-time type check.
    ''' </summary>
    Private WaterMakeupFeedSteamObjList As List(Of Object) = New List(Of Object)
    Private BoilerBlowdownBoilerObjList As List(Of Object) = New List(Of Object)
    Private BoilerBlowdownHRSGObjList As List(Of Object) = New List(Of Object)
    Private BoilerBlowdownDF_BoilerObjList As List(Of Object) = New List(Of Object)
    Private SteamVentSteamHeaderObjList As List(Of Object) = New List(Of Object)
    Private SteamHeaderWaterBlowdownObjList As List(Of Object) = New List(Of Object)
    Private SteamLeakingDemandSteamObjList As List(Of Object) = New List(Of Object)

    ' Variables to hold the actual value of the variable to add
    Private sWaterMakeupVariable As String = "SteamOut(" & Chr(34) & "SteamOut1" & Chr(34) & ").F"
    ''' <summary>
    ''' Boiler blowdown and steam header water blowdown read the same path, WaterOut("BlowDown").F,
    ''' from different model types. Only their model lists tell them apart.
    ''' </summary>
    Private sBoilerBlowdownVariable As String = "WaterOut(" & Chr(34) & "BlowDown" & Chr(34) & ").F"
    ''' <summary>
    ''' This is the same path as the last entry of smDeaeratorVarList.
    ''' </summary>
    Private sSteamVentVariable As String = "BlowSteam(" & Chr(34) & "BlowSteam1" & Chr(34) & ").F"
    ''' <summary>
    ''' This is the same path as the single entry of smDemandSteamVarList.
    ''' </summary>
    Private sSteamLeakingVariable As String = "SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").F"
    Private sSteamHeaderWaterBlowdownVariable As String = "WaterOut(" & Chr(34) & "BlowDown" & Chr(34) & ").F"


#End Region

#Region "ListDictionary"
    ''' <summary>
    ''' sHeadersList holds the same six types as the four header sub-lists below combined, in a
    ''' different order, so a type added to a sub-list is not added here by itself. When one of
    ''' these lists is stored in ListDictionary, the dictionary holds a reference to it, so a later
    ''' Add to the field's list also shows through the dictionary.
    ''' </summary>
    Private sHeadersList As List(Of String) = New List(Of String)(New String() {"SteamHeader", "Stm_mix", "PowerHeader", "FuelHeader", "Air_Mix", "AirHeader"})
    Private sSteamHeadersList As List(Of String) = New List(Of String)(New String() {"SteamHeader", "Stm_mix"})
    Private sPowerHeadersList As List(Of String) = New List(Of String)(New String() {"PowerHeader"})
    Private sFuelHeadersList As List(Of String) = New List(Of String)(New String() {"FuelHeader"})
    Private sAirHeadersList As List(Of String) = New List(Of String)(New String() {"AirHeader", "Air_Mix"})

    ''' <summary>
    ''' sUtilitiesSuppliesList equals the four supply sub-lists below combined, which hold one Feed
    ''' type each.
    ''' </summary>
    Private sUtilitiesSuppliesList As List(Of String) = New List(Of String)(New String() {"FeedAir", "FeedFuel", "FeedPower", "FeedSteam"})
    Private sUtilitiesSuppliesSteamWaterList As List(Of String) = New List(Of String)(New String() {"FeedSteam"})
    Private sUtilitiesSuppliesFuelList As List(Of String) = New List(Of String)(New String() {"FeedFuel"})
    Private sUtilitiesSuppliesPowerList As List(Of String) = New List(Of String)(New String() {"FeedPower"})
    Private sUtilitiesSuppliesAirList As List(Of String) = New List(Of String)(New String() {"FeedAir"})

    ''' <summary>
    ''' sUtilitiesDemandsList equals the four demand sub-lists below combined. Dual_Fuel_Demand is
    ''' in the fuel sub-list alongside DemandFuel.
    ''' </summary>
    Private sUtilitiesDemandsList As List(Of String) = New List(Of String)(New String() {"DemandAir", "DemandFuel", "DemandPower", "DemandSteam", "Dual_Fuel_Demand"})
    Private sUtilitiesDemandsSteamWaterList As List(Of String) = New List(Of String)(New String() {"DemandSteam"})
    Private sUtilitiesDemandsFuelList As List(Of String) = New List(Of String)(New String() {"DemandFuel", "Dual_Fuel_Demand"})
    Private sUtilitiesDemandsPowerList As List(Of String) = New List(Of String)(New String() {"DemandPower"})
    Private sUtilitiesDemandsAirList As List(Of String) = New List(Of String)(New String() {"DemandAir"})

    Private sBoilersBurnersList As List(Of String) = New List(Of String)(New String() {"Boiler", "DF_Boiler", "HRSG", "Burner", "Combustor"})
    Private sSteamTurbinesList As List(Of String) = New List(Of String)(New String() {"Stm_Turb", "MultiStageTurbine"})
    Private sGasTurbinesList As List(Of String) = New List(Of String)(New String() {"GasTurbine"})
    Private sDeaeratorsList As List(Of String) = New List(Of String)(New String() {"Deaerator"})
    Private sLetdownsDesuperheatersList As List(Of String) = New List(Of String)(New String() {"Desuperheater", "Stm_Valve", "Fuel_Valve", "Air_Valve"})
    Private sPumpsList As List(Of String) = New List(Of String)(New String() {"Pump"})
    Private sSwitchableDrivesList As List(Of String) = New List(Of String)(New String() {"DriveList", "PumpList"})

    ''' <summary>
    ''' These twelve types include SF_HeatEx, AF_HeatEx, FF_HeatEx and Fuel_Heater, whose s name
    ''' fields are declared under the Compressors comment in the SheetNames region.
    ''' </summary>
    Private sHeatExchangersList As List(Of String) = New List(Of String)(New String() {"AirAirExchanger", "AS_HeatEx", "Chiller", "Condenser", "Fuel_Vap", "Heater", "Heater_1", "WW_HeatEx", "SF_HeatEx", "AF_HeatEx", "FF_HeatEx", "Fuel_Heater"})

    ''' <summary>
    ''' Stm_Flash is also in sSeparatorsList, so a steam flash model belongs to both the Steam Flash
    ''' and the Separators categories.
    ''' </summary>
    Private sSteamFlashList As List(Of String) = New List(Of String)(New String() {"Stm_Flash"})
    Private sSteamEjectorsList As List(Of String) = New List(Of String)(New String() {"SteamEjector"})
    Private sMultipliersList As List(Of String) = New List(Of String)(New String() {"AirMultiplier", "FuelMultiplier", "PowerMultiplier", "SteamMultiplier"})
    Private sEmissionsList As List(Of String) = New List(Of String)(New String() {"EmissionsChimney", "EmissionsNode", "NOXEstimator"})
    Private sPowerModelsList As List(Of String) = New List(Of String)(New String() {"CircuitBreaker"})
    Private sGeneralModelsList As List(Of String) = New List(Of String)(New String() {"GeneralModel"})
    Private sCompressorsList As List(Of String) = New List(Of String)(New String() {"Compressor"})

    'New Sheet
    Private sSeparatorsList As List(Of String) = New List(Of String)(New String() {"Fuel_Flash", "Stm_Flash"})
#End Region

#Region "SheetNames"
    'Headers
    Private sSteamHeader As String = "SteamHeader"
    ''' <summary>
    ''' This holds Stm_mix with a lower-case m, the same spelling used in sHeadersList and
    ''' sSteamHeadersList.
    ''' </summary>
    Private sStm_mix As String = "Stm_mix"
    Private sPowerHeader As String = "PowerHeader"
    Private sFuelHeader As String = "FuelHeader"
    Private sAir_Mix As String = "Air_Mix"


    'UtilitiesSupplies
    Private sFeedAir As String = "FeedAir"
    Private sFeedFuel As String = "FeedFuel"
    Private sFeedPower As String = "FeedPower"
    Private sFeedSteam As String = "FeedSteam"

    'UtilitiesDemands
    Private sDemandAir As String = "DemandAir"
    Private sDemandFuel As String = "DemandFuel"
    Private sDemandPower As String = "DemandPower"
    Private sDemandSteam As String = "DemandSteam"
    Private sDual_Fuel_Demand As String = "Dual_Fuel_Demand"


    'BoilersBurners
    'Boiler, DF_Boiler, HRSG, Burner, Combustor
    Private sBoiler As String = "Boiler"
    Private sDF_Boiler As String = "DF_Boiler"
    Private sHRSG As String = "HRSG"
    Private sBurner As String = "Burner"
    Private sCombustor As String = "Combustor"

    ' SteamTurbines
    Private sStm_Turb As String = "Stm_Turb"
    Private sMultiStageTurbine As String = "MultiStageTurbine"

    'GasTurbines
    Private sGasTurbine As String = "GasTurbine"

    'Deaerators
    Private sDeaerator As String = "Deaerator"
    ''' <summary>
    ''' Desuperheater and Stm_Valve are declared under the Deaerators comment, but by the lists
    ''' above they belong to sLetdownsDesuperheatersList, not sDeaeratorsList.
    ''' </summary>
    Private sDesuperheater As String = "Desuperheater"
    Private sStm_Valve As String = "Stm_Valve"

    'Pumps
    Private sPump As String = "Pump"

    'SwitchableDrives
    Private sDriveList As String = "DriveList"
    Private sPumpList As String = "PumpList"

    'airairexchanger
    Private sAirAirExchanger As String = "AirAirExchanger"
    'shell and tube or finfan 
    Private sAs_HeatEx As String = "AS_HeatEx"
    Private sChiller As String = "Chiller"
    Private sCondenser As String = "Condenser"
    'device
    Private sFuel_Vap As String = "Fuel_Vap"
    Private sHeater As String = "Heater"
    'unit
    Private sHeater_1 As String = "Heater_1"
    Private sWW_HeatEx As String = "WW_HeatEx"

    'Steam flash
    Private sStm_Flash As String = "Stm_Flash"

    'Steam ejector
    Private sSteamEjector As String = "SteamEjector"

    'Multipliers
    Private sAirMultiplier As String = "AirMultiplier"
    Private sFuelMultiplier As String = "FuelMultiplier"
    Private sPowerMultiplier As String = "PowerMultiplier"
    Private sSteamMultiplier As String = "SteamMultiplier"


    'Emissions
    Private sEmissionsChimney As String = "EmissionsChimney"
    Private sEmissionsNode As String = "EmissionsNode"
    Private sNOXEstimator As String = "NOXEstimator"

    'Power models
    Private sCircuitBreaker As String = "CircuitBreaker"

    'General Models
    Private sGeneralModel As String = "GeneralModel"

    'Compressors
    Private sSF_HeatEx As String = "SF_HeatEx"
    ''' <summary>
    ''' By the lists above, SF_HeatEx, AF_HeatEx, FF_HeatEx and Fuel_Heater are in
    ''' sHeatExchangersList, Fuel_Valve and Air_Valve are in sLetdownsDesuperheatersList, Compressor
    ''' is in sCompressorsList, and Fuel_Flash is in sSeparatorsList.
    ''' </summary>
    Private sAF_HeatEx As String = "AF_HeatEx"
    Private sFF_HeatEx As String = "FF_HeatEx"
    Private sFuel_Heater As String = "Fuel_Heater"
    Private sFuel_Valve As String = "Fuel_Valve"
    Private sAir_Valve As String = "Air_Valve"
    Private sCompressor As String = "Compressor"
    Private sFuel_Flash As String = "Fuel_Flash"

    ''' <summary>
    ''' AirHeader appears in both sHeadersList and sAirHeadersList.
    ''' </summary>
    Private sAirHeader As String = "AirHeader"

    ' Headers
    Private sSteamHeaderVarList As List(Of String) = New List(Of String)(New String() {"SteamInTotal", "SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").Connection(*).F", "SteamOutTotal", "SteamOut(" & Chr(34) & "SteamOut1" & Chr(34) & ").Connection(*).F", "FBlowSteam", "FBlowWater", "Fimbalance", "TinMix", "PinMix", "vfinmix", "Tout", "Pout", "vfout", "Qloss"})

    Private sStm_mixVarList As List(Of String) = New List(Of String)(New String() {"SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").Connection(*).F", "Fin", "Tmix", "Pmix", "vfmix"})
    ''' <summary>
    ''' A Connection(*) entry names a port and stream, then a wildcard connection, then an
    ''' attribute. For example, PowerIn("PowerIn1").Connection(*).Power covers the inlet side and
    ''' its PowerOut counterpart covers the outlet side.
    ''' </summary>
    Private sPowerHeaderVarList As List(Of String) = New List(Of String)(New String() {"PowerInTotal", "PowerIn(" & Chr(34) & "PowerIn1" & Chr(34) & ").Connection(*).Power", "PowerOutTotal", "PowerOut(" & Chr(34) & "PowerOut1" & Chr(34) & ").Connection(*).Power", "PowerImbalance"})
    ''' <summary>
    ''' Both connection paths here read the F_mass attribute, not F, and the list ends with the mix
    ''' properties CVMix, MWMix and ODMix.
    ''' </summary>
    Private sFuelHeaderVarList As List(Of String) = New List(Of String)(New String() {"Ftotal_mass", "FuelIn(" & Chr(34) & "FuelIn1" & Chr(34) & ").Connection(*).F_mass", "FuelOut(" & Chr(34) & "FuelOut1" & Chr(34) & ").Connection(*).F_mass", "FImbalance", "CVMix", "MWMix", "ODMix"})
    Private sAir_MixVarList As List(Of String) = New List(Of String)(New String() {"AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").F", "AirIn(" & Chr(34) & "AirIn1" & Chr(34) & ").Connection(*).F"})
    'Utilities Supplies

    Private sFeedAirVarList As List(Of String) = New List(Of String)(New String() {"Tout", "AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").F", "AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").F_vol"})

    Private sFeedFuelVarList As List(Of String) = New List(Of String)(New String() {"FuelOut(" & Chr(34) & "FuelOut1" & Chr(34) & ").F", "Fmass_out", "Fmol_out", "MWOut", "CVOut", "OD"})

    Private sFeedPowerVarList As List(Of String) = New List(Of String)(New String() {"PowerOut(" & Chr(34) & "PowerOut1" & Chr(34) & ").Power"})

    ''' <summary>
    ''' These are four plain names with no port path, whereas smFeedSteamVarList reads the flow as
    ''' SteamOut("SteamOut1").F.
    ''' </summary>
    Private sFeedSteamVarList As List(Of String) = New List(Of String)(New String() {"Pout", "Tout", "vfout", "Fout"})

    'Utilities Demands
    Private sDemandAirVarList As List(Of String) = New List(Of String)(New String() {"AirIn(" & Chr(34) & "AirIn1" & Chr(34) & ").F", "AirIn(" & Chr(34) & "AirIn1" & Chr(34) & ").F_vol", "AirIn(" & Chr(34) & "AirIn1" & Chr(34) & ").T", "AirIn(" & Chr(34) & "AirIn1" & Chr(34) & ").Density"})
    Private sDemandFuelVarList As List(Of String) = New List(Of String)(New String() {"Fuelin(" & Chr(34) & "FuelIn1" & Chr(34) & ").F", "Fuelin(" & Chr(34) & "FuelIn1" & Chr(34) & ").F_mass", "Fuelin(" & Chr(34) & "FuelIn1" & Chr(34) & ").F_mol", "FuelIn(" & Chr(34) & "FuelIn1" & Chr(34) & ").OD", "FuelIn(" & Chr(34) & "FuelIn1" & Chr(34) & ").CV"})
    Private sDemandPowerVarList As List(Of String) = New List(Of String)(New String() {"PowerIn(" & Chr(34) & "PowerIn1" & Chr(34) & ").Power"})
    Private sDemandSteamVarList As List(Of String) = New List(Of String)(New String() {"SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").P", "SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").T", "SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").vf", "SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").F"})
    ''' <summary>
    ''' The ten entries form two groups of five, one for each inlet, FuelIn1 and FuelIn2. The mass
    ''' and mole flows are plain Ffuel_mass_n and Ffuel_mol_n names, not port paths.
    ''' </summary>
    Private sDual_Fuel_DemandVarList As List(Of String) = New List(Of String)(New String() {"FuelIn(" & Chr(34) & "FuelIn1" & Chr(34) & ").F", "Ffuel_mass_1", "Ffuel_mol_1", "FuelIn(" & Chr(34) & "FuelIn1" & Chr(34) & ").OD", "FuelIn(" & Chr(34) & "FuelIn1" & Chr(34) & ").CV", "FuelIn(" & Chr(34) & "FuelIn2" & Chr(34) & ").F", "Ffuel_mass_2", "Ffuel_mol_2", "FuelIn(" & Chr(34) & "FuelIn2" & Chr(34) & ").OD", "FuelIn(" & Chr(34) & "FuelIn2" & Chr(34) & ").CV"})

    'BoilersBurners
    Private sBoilerVarList As List(Of String) = New List(Of String)(New String() {"OperationalStatus", "SteamOut(" & Chr(34) & "VHPSteam" & Chr(34) & ").F", "Fblowdown", "Fbfwin", "Ffuel", "Ffuel_mass", "Ffuel_mol", "Abs_Duty", "Boiler_Eff", "Pboiler", "Tboiler", "FanPower", "O2out", "Tfluegas", "PerFact"})
    Private sDF_BoilerVarList As List(Of String) = New List(Of String)(New String() {"OperationalStatus", "SteamOut(" & Chr(34) & "VHPSteam" & Chr(34) & ").F", "Fblowdown", "Fbfwin", "Ffuel_1", "Ffuel_Mass_1", "Ffuel_mol_1", "Ffuel_2", "Ffuel_Mass_2", "Ffuel_mol_2", "Abs_Duty", "Pboiler", "Tboiler", "FanPower", "O2out", "Tfluegas", "PerFact"})
    Private sHRSGVarList As List(Of String) = New List(Of String)(New String() {"OperationalStatus", "Fstmout", "Fblowdown", "Fbfwin", "Tbfwin", "AirIn(" & Chr(34) & "Air" & Chr(34) & ").F", "TAirIn", "Ffuel", "Ffuel_mass", "Ffuel_mol", "Pstmout", "Tstmout", "Duty", "HRSG_Eff", "O2out", "Tfluegas"})

    ' This is from burner model , Combustor, Absorber
    Private sBurnerVarList As List(Of String) = New List(Of String)(New String() {"NFuelIn", "Nburners", "BurnersinGroup(*)", "BurnerOn(*)", "FuelToBurners(*)", "AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").F", "TotalSOX(" & Chr(34) & "FuelOut1" & Chr(34) & ")", "TotalCO2(" & Chr(34) & "FuelOut1" & Chr(34) & ")", "SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").F", "SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").T", "SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").P", "SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").vf"})
    ''' <summary>
    ''' sBurnerVarList just above begins with the same five entries as smBurnerVarList. This
    ''' combustor list has no (*) entries.
    ''' </summary>
    Private sCombustorVarList As List(Of String) = New List(Of String)(New String() {"AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").F", "FuelIn(" & Chr(34) & "FuelIn1" & Chr(34) & ").F", "Ffuel_mass", "Ffuel_mol", "O2out", "CO2out", "NOXout", "SOXout", "TAirout", "CV", "MW"})

    Private sStm_TurbVarList As List(Of String) = New List(Of String)(New String() {"SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").F", "PowerOut(" & Chr(34) & "PowerOut1" & Chr(34) & ").Power", "Tin", "Pin", "Pout", "Tout", "Efficiency", "PerFact"})
    ''' <summary>
    ''' Unlike smMultiStageTurbineVarList, this list does not contain nStages, which is held on its
    ''' own in sMultiStageTurbinenStages below.
    ''' </summary>
    Private sMultiStageTurbineVarList As List(Of String) = New List(Of String)(New String() {"Pin", "Tin", "Fin", "TotalPower", "sFlow(*)", "sFExtr(*)", "sFInd(*)", "sPower(*)", "sTin(*)", "Spout(*)", "Stout(*)", "vfout(*)", "StagePerFact(*)", "PerFact"})
    Private sMultiStageTurbinenStages As String = "nStages"

    Private sGasTurbineVarList As List(Of String) = New List(Of String)(New String() {"OperationalStatus", "Power_A", "PowerAugmentation", "SteamIn(" & Chr(34) & "SteamInj" & Chr(34) & ").F", "SteamIn(" & Chr(34) & "SteamInj" & Chr(34) & ").P", "SteamIn(" & Chr(34) & "SteamInj" & Chr(34) & ").T", "SteamIn(" & Chr(34) & "SteamInj" & Chr(34) & ").vf", "TAirIn", "Humidity", "PowerTCorrection", "HumidityCorrection", "PerFact", "Ffuel", "Ffuel_mass", "Ffuel_mol", "MW", "CV", "OD", "FAirOut", "TAirOut", "O2Out"})

    'Deaerators
    Private sDeaeratorVarList As List(Of String) = New List(Of String)(New String() {"OperationalStatus", "Pdeaer", "Fwin", "Pwin", "Twin", "vfwin", "Fsin", "Psin", "Tsin", "Fbfw", "Pfw", "Tfw", "VFw", "Fvent", "Pvent", "Tvent", "VFs"})

    'letdewsdesuperheaters
    Private sDesuperheaterVarList As List(Of String) = New List(Of String)(New String() {"Fsin", "Psin", "Tsin", "Fwin", "Pwin", "Twin", "Fsout", "Psout", "Tsout", "VFsout"})
    Private sStm_ValveVarList As List(Of String) = New List(Of String)(New String() {"SteamOut(" & Chr(34) & "SteamOut1" & Chr(34) & ").F", "Psin", "Tsin", "vfsin", "Psout", "Tsout", "VFsout"})

    'Switchable Drives
    'Pump
    Private sPumpVarList As List(Of String) = New List(Of String)(New String() {"Power", "Efficiency", "Fin", "Pin", "Tin", "Fout", "Pout", "Tout", "Vfout"})


    ''' <summary>
    ''' This list contains every entry of smDriveListVarList, plus inlet conditions on the SteamIn1
    ''' stream and PowerSupplyTotal. sDriveListNoDrives holds the same NoDrives text as
    ''' smDriveListNoDrives, but in its own field.
    ''' </summary>
    Private sDriveListVarList As List(Of String) = New List(Of String)(New String() {"DriveName(*)", "DriveOption(*)", "DriveState(*)", "Psin(" & Chr(34) & "SteamIn1" & Chr(34) & ")", "Tsin(" & Chr(34) & "SteamIn1" & Chr(34) & ")", "vfsin(" & Chr(34) & "SteamIn1" & Chr(34) & ")", "SteamOut(" & Chr(34) & "SteamOut1" & Chr(34) & ").F", "Psout(" & Chr(34) & "SteamOut1" & Chr(34) & ")", "Tsout(" & Chr(34) & "SteamOut1" & Chr(34) & ")", "ShaftWork(*)", "PowerSupplyTotal", "RecirculationWork"})
    Private sDriveListNoDrives As String = "NoDrives"

    ''' <summary>
    ''' This list contains every entry of smPumpListVarList and adds inlet conditions, outlet vfsout
    ''' and PowerSupplyTotal.
    ''' </summary>
    Private sPumpListVarList As List(Of String) = New List(Of String)(New String() {"PumpName(*)", "PumpOption(*)", "PowerRequired(*)", "FsinTotal", "Tsin", "Psin", "vfsin", "Psout", "Tsout", "vfsout", "PowerSupply(*)", "PowerSupplyTotal"})
    Private sPumpListNoPumps As String = "NoPumps"
    'Heat Exchangers
    'Air Air Exchanger
    Private sAirAirExchangerVarList As List(Of String) = New List(Of String)(New String() {"Duty", "FHotAirIn", "THotAirIn", "THotAirOut", "FColdAirIn", "TColdAirIn", "TColdAirOut", "UA"})

    'AS_HeatEx
    Private sAs_HeatExVarList As List(Of String) = New List(Of String)(New String() {"LMTDFlowDir", "Duty", "LMTD", "Fain", "Tain", "Taout", "Fwin", "Pwin", "Twin", "vfwin", "Psout", "Tsout", "VFsout"})

    'Chiller
    Private sChillerVarList As List(Of String) = New List(Of String)(New String() {"Duty", "FAirin", "TAirIn", "TAirout", "Fsin", "Psin", "Tsin", "Pwout", "Twout", "VFwout", "Power"})

    'Condenser
    Private sCondenserVarList As List(Of String) = New List(Of String)(New String() {"Duty", "Fsin", "Psin", "Tsin", "Pwout", "Twout"})

    'Fuel_Vap
    Private sFuel_VapVarList As List(Of String) = New List(Of String)(New String() {"Duty", "Ffin", "Ffin_mass", "Ffin_mol", "CVin", "MWin", "ODin", "Fsin", "Psin", "Tsin", "Pwout", "Twout", "VFwout"})

    'Heater
    Private sHeaterVarList As List(Of String) = New List(Of String)(New String() {"Duty", "Fsin", "Psin", "Tsin", "Psout", "Tsout", "VFsout"})

    'Heater_1
    Private sHeater_1VarList As List(Of String) = New List(Of String)(New String() {"Duty", "Fsin", "Psin", "Tsin", "Pwout", "Twout", "VFwout"})

    'WW_HeatEx
    Private sWW_HeatExVarList As List(Of String) = New List(Of String)(New String() {"Duty", "LMTD", "Fhwin", "Thwin", "Phwin", "VFhwin", "Thwout", "Phwout", "VFhwout", "Fcwin", "Tcwin", "Pcwin", "vfcwin", "Tcwout", "Pcwout", "vfcwout"})

    'Steam flash
    Private sStm_FlashVarList As List(Of String) = New List(Of String)(New String() {"Fin", "Pin", "Tin", "vfin", "Fsout", "Pflash", "Tflash", "vfflash"})

    'Steam ejector
    Private sSteamEjectorVarList As List(Of String) = New List(Of String)(New String() {"EntrainmentRatio", "FixedInletFlow", "SteamOut(" & Chr(34) & "IPSteamOut" & Chr(34) & ").F", "SteamOut(" & Chr(34) & "IPSteamOut" & Chr(34) & ").P", "SteamOut(" & Chr(34) & "IPSteamOut" & Chr(34) & ").T", "SteamOut(" & Chr(34) & "IPSteamOut" & Chr(34) & ").vf"})

    'Multipliers
    Private sAirMultiplierVarList As List(Of String) = New List(Of String)(New String() {"Multiplier", "TotalInletAir", "AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").F", "Tmix"})
    ''' <summary>
    ''' Each of the four multiplier lists begins with Multiplier, the single entry of its sm
    ''' counterpart. After that, the fuel list gives totals and mix properties before the FuelOut1
    ''' stream flows.
    ''' </summary>
    Private sFuelMultiplierVarList As List(Of String) = New List(Of String)(New String() {"Multiplier", "Ftotal_enth", "Ftotal_mass", "Ftotal_mol", "Mwmix", "CVMix", "ODMix", "FuelOut(" & Chr(34) & "FuelOut1" & Chr(34) & ").F", "FuelOut(" & Chr(34) & "FuelOut1" & Chr(34) & ").F_mass", "FuelOut(" & Chr(34) & "FuelOut1" & Chr(34) & ").F_mol"})
    Private sPowerMultiplierVarList As List(Of String) = New List(Of String)(New String() {"Multiplier", "TotalInletPower", "PowerOut(" & Chr(34) & "PowerOut1" & Chr(34) & ").Power"})
    Private sSteamMultiplierVarList As List(Of String) = New List(Of String)(New String() {"Multiplier", "Fin", "Tinmix", "Pinmix", "VfinMix", "SteamOut(" & Chr(34) & "SteamOut1" & Chr(34) & ").F"})

    'Emissions
    Private sEmissionsChimneyVarList As List(Of String) = New List(Of String)(New String() {"AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").F", "AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").F_vol", "AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").O2", "O2Total", "AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").CO2", "CO2Total", "AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").NOX", "NOXTotal", "AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").SOX", "SOXTotal"})
    ''' <summary>
    ''' The seventeen entries pair each AirIn1 composition path with a flow name, then
    ''' RemainingTime, the totals and the end-of-period names. RemainingTime is the only entry
    ''' shared with smEmissionsNodeVarList.
    ''' </summary>
    Private sEmissionsNodeVarList As List(Of String) = New List(Of String)(New String() {"AirIn(" & Chr(34) & "AirIn1" & Chr(34) & ").F", "AirIn(" & Chr(34) & "AirIn1" & Chr(34) & ").F_vol", "TotalFlueMass", "TotalFlueVol", "AirIn(" & Chr(34) & "AirIn1" & Chr(34) & ").CO2", "CO2Flow", "AirIn(" & Chr(34) & "AirIn1" & Chr(34) & ").SOX", "SOXFlow", "AirIn(" & Chr(34) & "AirIn1" & Chr(34) & ").NOX", "NOXFlow", "RemainingTime", "TotalCO2", "TotalSOX", "TotalNOX", "EndofPeriodCO2conc", "EndOfPeriodSOXconc", "EndofPeriodNOXconc"})
    ''' <summary>
    ''' nAirOut is not an entry of either emissions list. It is kept in its own field, like the
    ''' nStages, NoDrives and NoPumps fields.
    ''' </summary>
    Private sEmissionsSwitchnAirOut As String = "nAirOut"
    ''' <summary>
    ''' This list has five paths, whereas smNOXEstimatorVarList holds a single empty entry.
    ''' </summary>
    Private sNOXEstimatorVarList As List(Of String) = New List(Of String)(New String() {"FuelOut(" & Chr(34) & "FuelOut1" & Chr(34) & ").F", "SteamOut(" & Chr(34) & "SteamOut1" & Chr(34) & ").F", "AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").F", "NOXGen_Fuel", "NOXGen"})

    'Power models
    Private sCircuitBreakerVarList As List(Of String) = New List(Of String)(New String() {"OperationalStatus", "Multiplier", "TotalInletPower", "TotalMVAR", "TotalMVA", "kV", "Amps"})

    'General Models

    Private sGeneralModelVarList As List(Of String) = New List(Of String)(New String() {"SteamInTotal(" & Chr(34) & "SteamIn(*)" & Chr(34) & ")",
"SteamOut(" & Chr(34) & "SteamOut(*)" & Chr(34) & ").F",
"SteamOut(" & Chr(34) & "SteamOut(*)" & Chr(34) & ").P",
"SteamOut(" & Chr(34) & "SteamOut(*)" & Chr(34) & ").T",
"SteamOut(" & Chr(34) & "SteamOut(*)" & Chr(34) & ").vf",
"WaterInTotal(" & Chr(34) & "WaterIn(*)" & Chr(34) & ")",
"WaterOut(" & Chr(34) & "WaterOut(*)" & Chr(34) & ").F",
"WaterOut(" & Chr(34) & "WaterOut(*)" & Chr(34) & ").P",
"WaterOut(" & Chr(34) & "WaterOut(*)" & Chr(34) & ").T",
"FuelInTotal(" & Chr(34) & "FuelIn(*)" & Chr(34) & ")",
"FuelInTotalMass(" & Chr(34) & "FuelIn(*)" & Chr(34) & ")",
"FuelInTotalMoles(" & Chr(34) & "FuelIn(*)" & Chr(34) & ")",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").F",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").F_mass",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").F_mol",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").MW",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").NI",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").OD",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").SI",
"FuelOut(" & Chr(34) & "FuelOut(*)" & Chr(34) & ").CI",
"CVMix(" & Chr(34) & "FuelIn(*)" & Chr(34) & ")",
"MWMix(" & Chr(34) & "FuelIn(*)" & Chr(34) & ")",
"ODMix(" & Chr(34) & "FuelIn(*)" & Chr(34) & ")",
"PowerInTotal(" & Chr(34) & "PowerIn(*)" & Chr(34) & ")",
"PowerOut(" & Chr(34) & "PowerOut(*)" & Chr(34) & ").Power",
"AirInTotal(" & Chr(34) & "AirIn(*)" & Chr(34) & ")",
"AirOut(" & Chr(34) & "AirOut(*)" & Chr(34) & ").F",
"AirOut(" & Chr(34) & "AirOut(*)" & Chr(34) & ").F_vol",
"AirOut(" & Chr(34) & "AirOut(*)" & Chr(34) & ").T"})


    'Compressors 
    Private sSF_HeatExVarList As List(Of String) = New List(Of String)(New String() {"Duty", " SteamIn(" & Chr(34) & "SteamIn1" & Chr(34) & ").F", "Psin", "Tsin", "Psout", "Tsout", "FuelIn(" & Chr(34) & "FuelIn1" & Chr(34) & ").F_mass", "FuelIn(" & Chr(34) & "FuelIn1" & Chr(34) & ").F", "Pfuelin", "Tfuelin", "Pfuelout", "Tfuelout", "vffuelout"})
    ''' <summary>
    ''' The SF and AF exchanger lists read the inlet fuel flow twice, as FuelIn("FuelIn1").F_mass
    ''' and as FuelIn("FuelIn1").F.
    ''' </summary>
    Private sAF_HeatExVarList As List(Of String) = New List(Of String)(New String() {"Duty", "Fairin", "Tairin", "Pairout", "Tairout", "FuelIn(" & Chr(34) & "FuelIn1" & Chr(34) & ").F_mass", "FuelIn(" & Chr(34) & "FuelIn1" & Chr(34) & ").F", "Tfuelin", "Pfuelout", "Tfuelout", "vfout"})
    ''' <summary>
    ''' The cold and hot sides form mirror groups of five: inlet flow, inlet T, outlet P, outlet T
    ''' and outlet vf.
    ''' </summary>
    Private sFF_HeatExVarList As List(Of String) = New List(Of String)(New String() {"Duty", "FColdin", "TColdin", "PColdout", "TColdout", "vfColdout", "FHotin", "THotin", "PHotout", "THotout", "vfHotout"})
    Private sFuel_HeaterVarList As List(Of String) = New List(Of String)(New String() {"Duty", "Fin_mass", "Pin", "Tin", "Pout", "Tout", "vfout"})
    Private sFuel_ValveVarList As List(Of String) = New List(Of String)(New String() {"Fin_mass", "Fin", "Pin", "Tin", "vfin", "Pout", "Tout", "vfout"})
    Private sAir_ValveVarList As List(Of String) = New List(Of String)(New String() {"Fin", "Pin", "Tin", "Pout", "Tout"})
    Private sCompressorVarList As List(Of String) = New List(Of String)(New String() {"PowerIn(" & Chr(34) & "PowerIn1" & Chr(34) & ").Power", "Fmass", "Pin", "Tin", "Pout", "Tout"})
    ''' <summary>
    ''' The list ends with separate vapour and liquid outlet mass flows after the inlet and outlet
    ''' conditions.
    ''' </summary>
    Private sFuel_FlashVarList As List(Of String) = New List(Of String)(New String() {"Fin_mass", "Fin", "Pin", "Tin", "vfin", "Pout", "Tout", "vfout", "Fout_vap_mass", "Fout_liq_mass"})
    ''' <summary>
    ''' Like the other header lists, this uses Connection(*) paths, on AirOut1 and AirIn1, followed
    ''' by the mix and outlet P and T.
    ''' </summary>
    Private sAirHeaderVarList As List(Of String) = New List(Of String)(New String() {"AirOut(" & Chr(34) & "AirOut1" & Chr(34) & ").Connection(*).F", "AirIn(" & Chr(34) & "AirIn1" & Chr(34) & ").Connection(*).F", "Pmix", "Tmix", "Pout", "Tout"})

#End Region

#Region "VariableList"
    'Break up of the inputs for a multi block equipment like Turbine Fbleed(*) at results part of Report
    'Dictionary to hold main header as Key eg MultiStageTurbine and VarList as value
    Public ModelVarDictionary As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))

    'Dictionary to hold main header as Key eg F and bool list as value
    Public VectorVarDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String)
    'End of part for break up

    Public GeneralModelDictionary As Dictionary(Of String, String) = New Dictionary(Of String, String)

    'List to hold Full names of all blocks in the model
    Public AllFullBlockNames As New List(Of String)

#End Region

    ''' <summary>
    ''' Keys are full block names compared ordinally and case-sensitively, and the values are typed
    ''' Object. AllFullBlockNames is a separate collection, so a name added to one is not added to
    ''' the other.
    ''' </summary>
    Public FullBlockNameToBlockObjkDictionary As Dictionary(Of String, Object) = New Dictionary(Of String, Object) 'All Blocks object Type vs Blocks 
    ''' <summary>
    ''' This list allows duplicate names and is separate from the keys of
    ''' FullStremNameToStreamObjDictionary on the next line.
    ''' </summary>
    Public AllFullStreamNames As List(Of String) = New List(Of String)
    ''' <summary>
    ''' The values are typed Object. Adding a stream name that is already a key throws
    ''' ArgumentException, whereas assigning through the indexer replaces the entry.
    ''' </summary>
    Public FullStremNameToStreamObjDictionary As Dictionary(Of String, Object) = New Dictionary(Of String, Object)

#Region "XMLVariables"
    'XMLfile
    Private sCSVFile As String = ""
    'File path to save result
    Private sXMLFile As String = ""

    'Spaces (in SL) for each level
    Private sW0 As String = "" 'For level 0
    ''' <summary>
    ''' sW0 is level 0 with no spaces, and each level adds three spaces, so level n is 3 × n spaces.
    ''' For example, sW12 is level 4 with 12 spaces.
    ''' </summary>
    Private sW3 As String = "   "  'For level 1
    Private sW6 As String = "      " 'For level 2
    Private sW9 As String = "         " 'For level 3
    Private sW12 As String = "            " 'For level 4
    Private sW15 As String = "               " 'For level 5
    Private sW18 As String = "                  " 'For level 6
    Private sW21 As String = "                     " 'For level 7
    ''' <summary>
    ''' sWS is a two-space step outside the three-space sequence and is not one of the eight entries
    ''' of SL. SL(i) holds 3 × i spaces; for example, SL(2) = sW6, which is six spaces. SL takes
    ''' these values when it is initialized, which works because the sW fields are declared above
    ''' it, and reassigning sW3 later leaves SL(1) unchanged.
    ''' </summary>
    Private sWS As String = "  "
#End Region


    ''' <summary>
    ''' Starts empty. Like sCSVFile and sXMLFile, it has no default path.
    ''' </summary>
    Private sExcelFile As String = ""

    'Chr(32)=space
    'list of leading spaces for lines which need indentation
    Private SL As List(Of String) = New List(Of String)(New String() {sW0, sW3, sW6, sW9, sW12, sW15, sW18, sW21})

    ''' <summary>
    ''' The text is a leading space, then bIndex, then = and Chr(34) for the opening
    ''' quote. It leaves the attribute value open, so whatever follows must add the value and a
    ''' closing Chr(34). ssbIndex below is built the same way.
    ''' </summary>
    Private sbIndex As String = " bIndex=" & Chr(34)
    ''' <summary>
    ''' Example: ssbIndex &amp; "2" &amp; Chr(34) gives the text sbIndex="2" with its leading space.
    ''' </summary>
    Private ssbIndex As String = " sbIndex=" & Chr(34)

    'Word Extraprocessing flags
    Private bfClsYes As Boolean = False
    ''' <summary>
    ''' Both processing flags start False and the constructor sets neither of them. msVariablePath
    ''' holds the label text that goes with bfVariablePathYes.
    ''' </summary>
    Private bfVariablePathYes As Boolean = False
    Private msVariablePath As String = "Variable Path"

End Class
