' Splits a long report table across pages in the XML writer oXml. Each routine closes the open
' Table and SubBlock, opens the next numbered SubBlock, writes the page element through WritePage,
' repeats the section title with "(continued)", and reopens a Table with its header row. They
' share oXml, the indent strings and the counter isbI with the rest of Reporter, so a Table must
' already be open inside a SubBlock.
Option Strict Off
Option Explicit On
Imports System.Math
Partial Public Class Reporter 





    Public Sub WriteNewPage4()


        ' Closing first keeps the new SubBlock a sibling instead of nesting it in the old one.
        oXml.WriteLine(sW9 & "</Table>")
        oXml.WriteLine(sW6 & "</SubBlock>")

        ' The counter moves on before it is written, so after SubBlock 2 the new one is 3.
        isbI = isbI + 1
        ' The trailing quote closes the attribute value that ssbIndex opens.
        oXml.WriteLine(sW6 & "<SubBlock" & ssbIndex & isbI.ToString & """>")


        Call WritePage(miPageNum, sW6)

        oXml.WriteLine(sW6 & "<Title>" & sModelInputSummary & " (continued)</Title>")

        oXml.WriteLine(sW9 & "<Table>")

        oXml.WriteLine(sW12 & "<Row>")
        oXml.WriteLine(sW15 & "<Column>  Process Type  </Column>")
        oXml.WriteLine(sW15 & "<Column>Model</Column>")
        oXml.WriteLine(sW15 & "<Column>Variable</Column>")
        oXml.WriteLine(sW15 & "<Column>Value</Column>")
        ' The unit header is written only when bYesUOMCol is set, so rows must match that column
        ' count.
        If bYesUOMCol = True Then
            ' This header takes its text from msUnit, where the other two routines write Unit.
            oXml.WriteLine(sW15 & "<Column>" & msUnit & "</Column>")
        End If
        oXml.WriteLine(sW12 & "</Row>")

    End Sub

    Public Sub WriteNewPage2Overall()

        oXml.WriteLine(sW9 & "</Table>")
        oXml.WriteLine(sW6 & "</SubBlock>")

        isbI = isbI + 1
        oXml.WriteLine(sW6 & "<SubBlock" & ssbIndex & isbI.ToString & """>")


        Call WritePage(miPageNum, sW6)

        oXml.WriteLine(sW6 & "<Title>" & sOverallStreamWaterBalance & " (continued)</Title>")

        oXml.WriteLine(sW9 & "<Table>")

        oXml.WriteLine(sW12 & "<Row>")
        oXml.WriteLine(sW15 & "<Column>Variable</Column>")
        oXml.WriteLine(sW15 & "<Column>Value</Column>")
        If bYesUOMCol = True Then
            oXml.WriteLine(sW15 & "<Column>Unit</Column>")
        End If

        oXml.WriteLine(sW12 & "</Row>")

    End Sub

    Public Sub WriteNewPage3()

        oXml.WriteLine(sW9 & "</Table>")
        oXml.WriteLine(sW6 & "</SubBlock>")

        isbI = isbI + 1
        oXml.WriteLine(sW6 & "<SubBlock" & ssbIndex & isbI.ToString & """>")

        Call WritePage(miPageNum, sW6)

        oXml.WriteLine(sW6 & "<Title>" & msCategory & " (continued)</Title>")

        ' Block details are repeated so the continued page is self-describing.
        oXml.WriteLine(sW9 & "<BlockName>" & msBlockName & "</BlockName>")
        oXml.WriteLine(sW9 & "<Hierarchy>" & msHierarchy & "</Hierarchy>")
        oXml.WriteLine(sW9 & "<BlockType>" & msBlockType & "</BlockType>")

        oXml.WriteLine(sW9 & "<Table>")

        oXml.WriteLine(sW12 & "<Row>")
        oXml.WriteLine(sW15 & "<Column>Variable</Column>")
        oXml.WriteLine(sW15 & "<Column>Value</Column>")

        If bYesUOMCol = True Then
            oXml.WriteLine(sW15 & "<Column>Unit</Column>")
        End If
        oXml.WriteLine(sW12 & "</Row>")

    End Sub

End Class
