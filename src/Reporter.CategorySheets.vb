' Drives the per-category parts of the report: one method writes a numbered XML block for each
' selected category, and two methods prepare worksheets for the Excel output. GetParse3 walks the
' categories whose flag in CategoryDictionary is True. For each one it writes the opening tag and
' a title, and adds a CSV heading and a page marker when those outputs are on. It then hands the
' category's list to GetParseCategoryBlocks3 and closes the block. CreateExcelLists turns a
' category into groups of type names, with a parallel list of flags telling whether any scripted
' block resolves to a type in each group. CreateWorkSheetUp takes one such group and picks a sheet
' title from its first entry before creating the sheet.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Math
Imports System.Collections.Generic
Imports Microsoft.Win32
Imports System.Windows.Forms

Partial Public Class Reporter

    ''' <summary>
    ''' oFile is late-bound because Option Strict is Off, so its WriteLine calls are resolved at run
    ''' time. It is only touched when bYesCsvReport is set. The shared block counter ibI keeps
    ''' growing across calls, because it is only incremented here and never reset.
    ''' </summary>
    Public Sub GetParse3(ByRef oFile As Object)
        Dim sCategory As String
        'only parse under fended catory when it is called in the report frm
        Dim categories As New List(Of String)(CategoryDictionary.Keys)
        For Each sCategory In categories
            ' Unselected categories write nothing and do not advance ibI, so block numbers stay
            ' consecutive among selected ones. For example, with flags True, False, True and ibI
            ' at 0, the blocks are numbered 1 and 2.
            If CategoryDictionary(sCategory) = True Then
                ibI += 1
                ' The closing literal appends a double quote and '>' after the counter, so the
                ' number ends up inside a quoted attribute that the text in sbIndex begins.
                oXml.WriteLine(sW3 & "<Block" & sbIndex & ibI.ToString & """>")
                If bYesCsvReport Then
                    ' In the CSV output the category name is indented five spaces and followed by
                    ' an empty line before the block's own rows.
                    oFile.WriteLine("     " & sCategory)
                    oFile.WriteLine()
                End If

                If bYesPages Then
                    ' The line count restarts at 1 for every block, and a page element is written
                    ' before the title. bPageInBlock records that a page was opened inside this
                    ' block.
                    msLineCount = 1
                    WritePage(miPageNum, sW6)
                    bPageInBlock = True
                End If
                ' The category is stored in the shared field before the body is written, so
                ' msCategory holds the category being processed for the whole run of
                ' GetParseCategoryBlocks3.
                msCategory = sCategory
                oXml.WriteLine(sW6 & "<Title>" & sCategory & "</Title>")
                ' The block body is written between the Title element and the closing Block tag,
                ' so everything the call writes to oXml is nested inside this block.
                GetParseCategoryBlocks3(ListDictionary(sCategory), sCategory, oFile)
                oXml.WriteLine(sW3 & "</Block>")
            End If
        Next sCategory
    End Sub

    ''' <summary>
    ''' ExcelList receives groups, each a List(Of String) of type names. Header, utility and
    ''' switchable-drive categories get fixed groups. Equipment categories get the caller's list
    ''' itself as their only group, which is the same object, not a copy. A category with no case
    ''' leaves both outputs empty.
    ''' </summary>
    Public Sub CreateExcelLists(ByRef sCategory As String, ByRef list As List(Of String), ByRef ExcelList As List(Of Object), ByRef ExcelListBool As List(Of Boolean))
        ' Both outputs are cleared first, so groups and flags from an earlier call never carry
        ' over into this one.
        ExcelList.Clear()
        ExcelListBool.Clear()
        Dim OneResName As String
        Dim bGroupFound As Boolean
        Select Case sCategory
            ' The combined header category yields four groups in the order steam, power, fuel,
            ' air. ExcelListBool will hold flags in that same order.
            Case sHeaders
                Dim list1 As New List(Of String)
                ' A group with two names counts as present if a block of either type exists, so
                ' steam headers and steam mixers share one sheet.
                list1.Add("SteamHeader")
                list1.Add("Stm_mix")
                ExcelList.Add(list1)
                Dim list2 As New List(Of String)
                list2.Add("PowerHeader")
                ExcelList.Add(list2)
                Dim list3 As New List(Of String)
                list3.Add("FuelHeader")
                ExcelList.Add(list3)
                Dim list4 As New List(Of String)
                list4.Add("Air_Mix")
                ExcelList.Add(list4)
            Case sSteamHeaders
                Dim list1 As New List(Of String)
                list1.Add("SteamHeader")
                list1.Add("Stm_mix")
                ExcelList.Add(list1)
            Case sPowerHeaders
                Dim list2 As New List(Of String)
                list2.Add("PowerHeader")
                ExcelList.Add(list2)
            Case sFuelHeaders
                Dim list3 As New List(Of String)
                list3.Add("FuelHeader")
                ExcelList.Add(list3)
            Case sAirHeaders
                Dim list4 As New List(Of String)
                list4.Add("AirHeader")
                list4.Add("Air_Mix")
                ExcelList.Add(list4)
            Case sUtilitiesSupplies
                Dim list1 As New List(Of String)
                list1.Add("FeedAir")
                ExcelList.Add(list1)
                Dim list2 As New List(Of String)
                list2.Add("FeedFuel")
                ExcelList.Add(list2)
                Dim list3 As New List(Of String)
                list3.Add("FeedPower")
                ExcelList.Add(list3)
                Dim list4 As New List(Of String)
                list4.Add("FeedSteam")
                ExcelList.Add(list4)
            Case sUtilitiesSuppliesSteamWater
                Dim list1 As New List(Of String)
                list1.Add("FeedSteam")
                ExcelList.Add(list1)
            Case sUtilitiesSuppliesFuel
                Dim list2 As New List(Of String)
                list2.Add("FeedFuel")
                ExcelList.Add(list2)
            Case sUtilitiesSuppliesPower
                Dim list3 As New List(Of String)
                list3.Add("FeedPower")
                ExcelList.Add(list3)
            Case sUtilitiesSuppliesAir
                Dim list4 As New List(Of String)
                list4.Add("FeedAir")
                ExcelList.Add(list4)
            ' The combined demands category yields five groups in the order air, fuel, steam, dual
            ' fuel, power. Indexes into ExcelListBool follow this order, not alphabetical order.
            Case sUtilitiesDemands
                Dim list1 As New List(Of String)
                list1.Add("DemandAir")
                ExcelList.Add(list1)
                Dim list2 As New List(Of String)
                list2.Add("DemandFuel")
                ExcelList.Add(list2)
                Dim list3 As New List(Of String)
                list3.Add("DemandSteam")
                ExcelList.Add(list3)
                Dim list5 As New List(Of String)
                list5.Add("Dual_Fuel_Demand")
                ExcelList.Add(list5)
                Dim list4 As New List(Of String)
                list4.Add("DemandPower")
                ExcelList.Add(list4)
            Case sUtilitiesDemandsSteamWater
                Dim list3 As New List(Of String)
                list3.Add("DemandSteam")
                ExcelList.Add(list3)
            Case sUtilitiesDemandsFuel
                Dim list2 As New List(Of String)
                list2.Add("DemandFuel")
                ExcelList.Add(list2)
                ' Fuel demands has two groups, so unlike the other single-utility categories it
                ' goes through the block search below.
                Dim list5 As New List(Of String)
                list5.Add("Dual_Fuel_Demand")
                ExcelList.Add(list5)
            Case sUtilitiesDemandsPower
                Dim list4 As New List(Of String)
                list4.Add("DemandPower")
                ExcelList.Add(list4)
            Case sUtilitiesDemandsAir
                Dim list1 As New List(Of String)
                list1.Add("DemandAir")
                ExcelList.Add(list1)
            ' These equipment categories always produce exactly one group, so they take the Count
            ' = 1 path and are flagged present without any lookup.
            Case sBoilersBurners
                ExcelList.Add(list)
            Case sSteamTurbines
                ExcelList.Add(list)
            Case sGasTurbines
                ExcelList.Add(list)
            Case sDeaerators
                ExcelList.Add(list)
            Case sLetdownsDesuperheaters
                ExcelList.Add(list)
            Case sPumps
                ExcelList.Add(list)
            Case sSwitchableDrives
                ' Switchable drives has two groups, so each of them is checked against the
                ' scripted blocks.
                Dim list1 As New List(Of String)
                list1.Add("DriveList")
                ExcelList.Add(list1)
                Dim list2 As New List(Of String)
                list2.Add("PumpList")
                ExcelList.Add(list2)
            Case sHeatExchangers
                ExcelList.Add(list)
            Case sSteamFlash
                ExcelList.Add(list)
            Case sSteamEjectors
                ExcelList.Add(list)
            Case sMultipliers
                ExcelList.Add(list)
            Case sEmissions
                ExcelList.Add(list)
            Case sPowerModels
                ExcelList.Add(list)
            Case sGeneralModels
                ExcelList.Add(list)
            Case sCompressors
                ExcelList.Add(list)
            Case sSeparators
                ExcelList.Add(list)
        End Select

        ' With a single group, the flag is True without searching, even when that group is empty.
        If ExcelList.Count = 1 Then
            ExcelListBool.Add(True)
            Exit Sub
        ElseIf ExcelList.Count > 1 Then
            For Each oneList As List(Of String) In ExcelList
                bGroupFound = False
                For Each OneType As String In oneList
                    ' Each block name from AllFullBlockNamesByScript is resolved through oASF and
                    ' its TypeName is compared with the group's type. In the worst case this is
                    ' groups × types × blocks resolve calls.
                    For Each OneBlockName As Object In AllFullBlockNamesByScript
                        OneResName = oASF.resolve(OneBlockName).TypeName

                        If OneType = OneResName Then

                            bGroupFound = True
                            ' This leaves only the block loop; the check just below then leaves
                            ' the type loop, so the search for a group stops at its first match.
                            Exit For

                        End If

                    Next
                    ' Example: for the group {"SteamHeader", "Stm_mix"} where only a "Stm_mix"
                    ' block exists, the first type scans every block without a match, the second
                    ' matches, and the group's flag becomes True.
                    If bGroupFound Then
                        Exit For
                    End If
                Next

                ' One flag is added per group, in group order, so ExcelListBool(i) always
                ' describes ExcelList(i).
                ExcelListBool.Add(bGroupFound)
            Next

        End If

    End Sub

    ''' <summary>
    ''' listE is expected to be one group of the kind CreateExcelLists builds, and only its first
    ''' entry is read. An empty listE makes Item(0) throw in every branch except the equipment
    ''' branch, which never reads it. Nothing is created unless bYesExcelReport is set. A category
    ''' matched by no branch does nothing.
    ''' </summary>
    Public Sub CreateWorkSheetUp(ByRef ExcelList As List(Of Object), ByRef listE As List(Of String), ByRef sCategory As String)

        ' If the first entry matches none of the cases in its branch, the name stays empty and the
        ' sheet and title row are created with an empty name.
        Dim sWorkSheetName As String = ""
        If sCategory = sHeaders Then
            ' The combined header category keys its air sheet on "Air_Mix", the only name in its
            ' air group, while the separate air category below also accepts "AirHeader".
            Select Case listE.Item(0)
                Case "SteamHeader"
                    sWorkSheetName = "Steam-Water Headers"
                Case "PowerHeader"
                    sWorkSheetName = "Power Headers"
                Case "FuelHeader"
                    sWorkSheetName = "Fuel Headers"
                Case "Air_Mix"
                    sWorkSheetName = "Air Headers"

            End Select
            If bYesExcelReport Then

                CreateWorkSheetHeader(sWorkSheetName)
                ' Every branch repeats the same order: the sheet header, then the table header
                ' with the same fixed arguments, then a title row carrying the sheet name.
                CreateTableHeader2(256, 127, 127, 512, 2)
                CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
            End If
        ElseIf sCategory = sSteamHeaders Then
            Select Case listE.Item(0)
                Case "SteamHeader"
                    sWorkSheetName = "Steam-Water Headers"
            End Select
            If bYesExcelReport Then

                CreateWorkSheetHeader(sWorkSheetName)
                CreateTableHeader2(256, 127, 127, 512, 2)
                CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
            End If
        ElseIf sCategory = sPowerHeaders Then
            Select Case listE.Item(0)
                Case "PowerHeader"
                    sWorkSheetName = "Power Headers"
            End Select
            If bYesExcelReport Then

                CreateWorkSheetHeader(sWorkSheetName)
                CreateTableHeader2(256, 127, 127, 512, 2)
                CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
            End If
        ElseIf sCategory = sFuelHeaders Then
            Select Case listE.Item(0)
                Case "FuelHeader"
                    sWorkSheetName = "Fuel Headers"
            End Select
            If bYesExcelReport Then

                CreateWorkSheetHeader(sWorkSheetName)
                CreateTableHeader2(256, 127, 127, 512, 2)
                CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
            End If
        ElseIf sCategory = sAirHeaders Then
            Select Case listE.Item(0)
                Case "AirHeader", "Air_Mix"
                    sWorkSheetName = "Air Headers"
            End Select
            If bYesExcelReport Then

                CreateWorkSheetHeader(sWorkSheetName)
                CreateTableHeader2(256, 127, 127, 512, 2)
                CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
            End If
        ElseIf sCategory = sUtilitiesSupplies Then
            Select Case listE.Item(0)
                Case "FeedAir"
                    sWorkSheetName = "Air Supplies"
                Case "FeedFuel"
                    sWorkSheetName = "Fuel Supplies"
                Case "FeedPower"
                    sWorkSheetName = "Power Supplies"
                Case "FeedSteam"
                    sWorkSheetName = "Steam Supplies"

            End Select
            If bYesExcelReport Then

                CreateWorkSheetHeader(sWorkSheetName)
                CreateTableHeader2(256, 127, 127, 512, 2)
                CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
            End If
        ElseIf sCategory = sUtilitiesSuppliesSteamWater Then
            ' The single-utility branches first clear and then register worksheet info with the
            ' sheet name, a flag and the type name. The standard header is written only if
            ' bfClsYes is False after that registration.
            Dim sCName As String = ""
            Select Case listE.Item(0)
                Case "FeedSteam"
                    sCName = "FeedSteam"
                    sWorkSheetName = "Steam Supplies"
            End Select
            If bYesExcelReport Then
                DeletemCWorkSheetInfo()
                ' Supply branches pass False here, while the matching demand branches below pass
                ' True; this flag is the only difference between the two sets of calls.
                CreateCWorkSheetInfo(sWorkSheetName, False, sCName)
                If bfClsYes = False Then
                    CreateWorkSheetHeader(sWorkSheetName)
                    CreateTableHeader2(256, 127, 127, 512, 2)
                    CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
                End If
            End If

        ElseIf sCategory = sUtilitiesSuppliesFuel Then
            Dim sCName As String = ""
            Select Case listE.Item(0)
                Case "FeedFuel"
                    sCName = "FeedFuel"
                    sWorkSheetName = "Fuel Supplies"
            End Select
            If bYesExcelReport Then

                DeletemCWorkSheetInfo()
                CreateCWorkSheetInfo(sWorkSheetName, False, sCName)
                If bfClsYes = False Then
                    CreateWorkSheetHeader(sWorkSheetName)
                    CreateTableHeader2(256, 127, 127, 512, 2)
                    CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
                End If
            End If
        ElseIf sCategory = sUtilitiesSuppliesPower Then
            Dim sCName As String = ""
            Select Case listE.Item(0)
                Case "FeedPower"
                    sCName = "FeedPower"
                    sWorkSheetName = "Power Supplies"
            End Select
            If bYesExcelReport Then
                DeletemCWorkSheetInfo()
                CreateCWorkSheetInfo(sWorkSheetName, False, sCName)
                If bfClsYes = False Then
                    CreateWorkSheetHeader(sWorkSheetName)
                    CreateTableHeader2(256, 127, 127, 512, 2)
                    CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
                End If
            End If
        ElseIf sCategory = sUtilitiesSuppliesAir Then

            Dim sCName As String = ""
            Select Case listE.Item(0)
                Case "FeedAir"
                    sCName = "FeedAir"
                    sWorkSheetName = "Air Supplies"
            End Select
            If bYesExcelReport Then
                DeletemCWorkSheetInfo()
                CreateCWorkSheetInfo(sWorkSheetName, False, sCName)
                If bfClsYes = False Then
                    CreateWorkSheetHeader(sWorkSheetName)
                    CreateTableHeader2(256, 127, 127, 512, 2)
                    CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
                End If
            End If
        ElseIf sCategory = sUtilitiesDemands Then
            Select Case listE.Item(0)
                Case "DemandAir"
                    sWorkSheetName = "Air Demands"
                Case "DemandFuel"
                    sWorkSheetName = "Fuel Demands"
                Case "DemandPower"
                    sWorkSheetName = "Power Demands"
                Case "DemandSteam"
                    sWorkSheetName = "Steam Demands"
                Case "Dual_Fuel_Demand"
                    sWorkSheetName = "Dual Fuel Demands"

            End Select
            If bYesExcelReport Then
                CreateWorkSheetHeader(sWorkSheetName)
                CreateTableHeader2(256, 127, 127, 512, 2)
                CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
            End If
        ElseIf sCategory = sUtilitiesDemandsSteamWater Then
            Dim sCName As String = ""
            Select Case listE.Item(0)
                Case "DemandSteam"
                    sCName = "DemandSteam"
                    sWorkSheetName = "Steam Demands"
            End Select
            If bYesExcelReport Then
                DeletemCWorkSheetInfo()
                ' True marks a demand sheet, in contrast to the False passed by the supply
                ' branches.
                CreateCWorkSheetInfo(sWorkSheetName, True, sCName)
                If bfClsYes = False Then
                    CreateWorkSheetHeader(sWorkSheetName)
                    CreateTableHeader2(256, 127, 127, 512, 2)
                    CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
                End If
            End If
        ElseIf sCategory = sUtilitiesDemandsFuel Then
            Dim sCName As String = ""
            ' Either group from the fuel demand category can arrive here, so the type name and
            ' sheet title follow whichever one is first in listE.
            Select Case listE.Item(0)
                Case "DemandFuel"
                    sCName = "DemandFuel"
                    sWorkSheetName = "Fuel Demands"
                Case "Dual_Fuel_Demand"
                    sCName = "Dual_Fuel_Demand"
                    sWorkSheetName = "Dual Fuel Demands"
            End Select
            If bYesExcelReport Then
                DeletemCWorkSheetInfo()
                CreateCWorkSheetInfo(sWorkSheetName, True, sCName)
                If bfClsYes = False Then
                    CreateWorkSheetHeader(sWorkSheetName)
                    CreateTableHeader2(256, 127, 127, 512, 2)
                    CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
                End If
            End If
        ElseIf sCategory = sUtilitiesDemandsPower Then
            Dim sCName As String = ""
            Select Case listE.Item(0)
                Case "DemandPower"
                    sCName = "DemandPower"
                    sWorkSheetName = "Power Demands"
            End Select
            If bYesExcelReport Then
                DeletemCWorkSheetInfo()
                CreateCWorkSheetInfo(sWorkSheetName, True, sCName)
                If bfClsYes = False Then
                    CreateWorkSheetHeader(sWorkSheetName)
                    CreateTableHeader2(256, 127, 127, 512, 2)
                    CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
                End If
            End If
        ElseIf sCategory = sUtilitiesDemandsAir Then
            Dim sCName As String = ""
            Select Case listE.Item(0)
                Case "DemandAir"
                    sCName = "DemandAir"
                    sWorkSheetName = "Air Demands"
            End Select
            If bYesExcelReport Then

                DeletemCWorkSheetInfo()
                CreateCWorkSheetInfo(sWorkSheetName, True, sCName)
                If bfClsYes = False Then
                    CreateWorkSheetHeader(sWorkSheetName)
                    CreateTableHeader2(256, 127, 127, 512, 2)
                    CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
                End If
            End If
        ElseIf sCategory = sBoilersBurners OrElse
                                sCategory = sSteamTurbines OrElse
                                sCategory = sGasTurbines OrElse
                                sCategory = sDeaerators OrElse
                                sCategory = sLetdownsDesuperheaters OrElse
                                          sCategory = sPumps OrElse
                                          sCategory = sSteamFlash OrElse
                                          sCategory = sSteamEjectors OrElse
                                          sCategory = sMultipliers OrElse
                                          sCategory = sEmissions OrElse
                                          sCategory = sPowerModels OrElse
                                          sCategory = sGeneralModels OrElse
        sCategory = sHeatExchangers OrElse
        sCategory = sCompressors OrElse
        sCategory = sSeparators Then

            ' Equipment categories use the category text itself as both the sheet name and the
            ' title, so listE is not read in this branch.
            If bYesExcelReport Then
                CreateWorkSheetHeader(sCategory)
                CreateTableHeader2(256, 127, 127, 512, 2)
                CreateRow2(sCategory, sW0, sCategory, 2, 3, 1)
            End If
        ElseIf sCategory = sSwitchableDrives Then
            ' Drive and pump lists get separate sheets, one for each of the two groups
            ' CreateExcelLists builds for this category.
            Select Case listE.Item(0)
                Case "DriveList"
                    sWorkSheetName = "Drive Lists"
                Case "PumpList"
                    sWorkSheetName = "Pump Lists"
            End Select
            If bYesExcelReport Then

                CreateWorkSheetHeader(sWorkSheetName)
                CreateTableHeader2(256, 127, 127, 512, 2)
                CreateRow2(sWorkSheetName, sW0, sWorkSheetName, 2, 3, 1)
            End If
        End If

    End Sub
End Class
