' Builds the report's table of contents in two forms at once: an XML block written through the
' class-level oXml writer, which is always produced, and a plain-text list written to the caller's
' oFile, which is produced only when bYesCsvReport is set. Each report category appears only if
' its own bCategory flag is true, and the categories are emitted in the fixed order of the blocks
' below. Titles come from class-level strings such as sTableOfContents and sPumps, and indentation
' comes from sW9 and sW12.
Option Strict Off
Option Explicit On

Imports System
Imports Microsoft.Win32
Partial Public Class Reporter

    ''' <summary>
    ''' oFile is typed Object, and Option Strict Off lets WriteLine on it bind late at run time. It
    ''' is only touched when bYesCsvReport is true, so it may be left unset when the CSV report is
    ''' off. If it is Nothing while that flag is on, the first WriteLine fails at run time.
    ''' </summary>
    Public Sub GetTableContents3(ByRef oFile As Object)

        'Table of Contents
        oXml.WriteLine(vbTab & "<Contents>")

        ' CSV report next line
        If bYesCsvReport Then
            oFile.WriteLine(sTableOfContents)
            oFile.WriteLine()
        End If

        ' WritePage runs after the opening Contents tag and before the Title, so anything it
        ' writes lands ahead of the title and inside the block.
        If bYesPages Then WritePage(miPageNum, sW12)

        ' The Title is written unconditionally. If every category flag is false, the XML still
        ' holds a Contents element containing only its Title, and the CSV still gets the heading
        ' and the blank line.
        oXml.WriteLine(sW12 & "<Title>" & sTableOfContents & "</Title>")

        ' Every category block follows the same pattern: a true flag writes the same string to the
        ' CSV (if enabled) and as a Category element. For example, with only bCategoryHeaders and
        ' bCategoryPumps true and the CSV enabled, the CSV reads heading, blank, sHeaders, sPumps,
        ' and the XML holds Title plus two Category lines in that order.
        If bCategoryModelInputSummary = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sModelInputSummary)
            End If

            ' The category text is concatenated straight into the element, so the XML shows the
            ' string exactly as it is held.
            oXml.WriteLine(sW12 & "<Category>" & sModelInputSummary & "</Category>")
        End If

        If bCategoryOverallStreamWaterBalance = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sOverallStreamWaterBalance)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sOverallStreamWaterBalance & "</Category>")
        End If

        ' The three header groups that follow (steam, power, fuel) and air come after the general
        ' headers entry. Moving a block changes the position of that entry in both outputs
        ' together.
        If bCategoryHeaders = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sHeaders)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sHeaders & "</Category>")
        End If


        If bCategorySteamHeaders = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sSteamHeaders)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sSteamHeaders & "</Category>")
        End If


        If bCategoryPowerHeaders = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sPowerHeaders)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sPowerHeaders & "</Category>")
        End If


        If bCategoryFuelHeaders = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sFuelHeaders)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sFuelHeaders & "</Category>")
        End If

        If bCategoryAirHeaders = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sAirHeaders)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sAirHeaders & "</Category>")
        End If

        If bCategoryUtilitiesSupplies = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sUtilitiesSupplies)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sUtilitiesSupplies & "</Category>")
        End If

        ' The steam/water, fuel, power and air sub-entries under supplies mirror the same four
        ' sub-entries under demands further down. Each has an independent flag, so a sub-entry can
        ' be listed without its parent entry.
        If bCategoryUtilitiesSuppliesSteamWater = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sUtilitiesSuppliesSteamWater)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sUtilitiesSuppliesSteamWater & "</Category>")
        End If

        If bCategoryUtilitiesSuppliesFuel = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sUtilitiesSuppliesFuel)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sUtilitiesSuppliesFuel & "</Category>")
        End If

        If bCategoryUtilitiesSuppliesPower = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sUtilitiesSuppliesPower)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sUtilitiesSuppliesPower & "</Category>")
        End If

        If bCategoryUtilitiesSuppliesAir = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sUtilitiesSuppliesAir)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sUtilitiesSuppliesAir & "</Category>")
        End If

        If bCategoryUtilitiesDemands = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sUtilitiesDemands)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sUtilitiesDemands & "</Category>")
        End If

        If bCategoryUtilitiesDemandsSteamWater = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sUtilitiesDemandsSteamWater)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sUtilitiesDemandsSteamWater & "</Category>")
        End If

        If bCategoryUtilitiesDemandsFuel = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sUtilitiesDemandsFuel)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sUtilitiesDemandsFuel & "</Category>")
        End If

        If bCategoryUtilitiesDemandsPower = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sUtilitiesDemandsPower)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sUtilitiesDemandsPower & "</Category>")
        End If

        If bCategoryUtilitiesDemandsAir = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sUtilitiesDemandsAir)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sUtilitiesDemandsAir & "</Category>")
        End If

        ' From here the blocks list equipment categories. Adding a new category means adding a
        ' flag test here in the desired position, with both the CSV and the XML write inside it,
        ' so the two outputs stay in step.
        If bCategoryBoilersBurners = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sBoilersBurners)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sBoilersBurners & "</Category>")
        End If

        If bCategorySteamTurbines = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sSteamTurbines)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sSteamTurbines & "</Category>")
        End If

        If bCategoryCompressors = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sCompressors)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sCompressors & "</Category>")
        End If

        If bCategoryGasTurbines = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sGasTurbines)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sGasTurbines & "</Category>")
        End If

        If bCategoryDeaerators = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sDeaerators)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sDeaerators & "</Category>")
        End If

        If bCategoryLetdownsDesuperheaters = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sLetdownsDesuperheaters)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sLetdownsDesuperheaters & "</Category>")
        End If

        If bCategoryPumps = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sPumps)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sPumps & "</Category>")
        End If

        If bCategorySwitchableDrives = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sSwitchableDrives)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sSwitchableDrives & "</Category>")
        End If

        If bCategoryHeatExchangers = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sHeatExchangers)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sHeatExchangers & "</Category>")
        End If

        If bCategorySteamFlash = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sSteamFlash)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sSteamFlash & "</Category>")
        End If

        If bCategorySteamEjectors = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sSteamEjectors)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sSteamEjectors & "</Category>")
        End If

        If bCategoryMultipliers = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sMultipliers)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sMultipliers & "</Category>")
        End If

        If bCategoryEmissions = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sEmissions)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sEmissions & "</Category>")
        End If


        ' The two model categories close the list, so in both outputs they always follow any
        ' equipment and emissions entries that are shown.
        If bCategoryPowerModels = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sPowerModels)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sPowerModels & "</Category>")

        End If

        If bCategoryGeneralModels = True Then
            If bYesCsvReport Then
                oFile.WriteLine(sGeneralModels)
            End If

            oXml.WriteLine(sW12 & "<Category>" & sGeneralModels & "</Category>")
        End If

        ' The closing tag is indented with sW9 while the opening tag used vbTab. The children use
        ' sW12, so changing any of these widths shifts only the lines that use it.
        oXml.WriteLine(sW9 & "</Contents>")

    End Sub

End Class
