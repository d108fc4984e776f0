' Declarations of Excel's interop types, only the members that src/Reporter.CreateReport.vb
' and src/Reporter.ExcelTabsAndCategory1.vb call. Nothing implements them and no class answers
' to the ProgId "Excel.Application": Excel automation cannot run here, so CreateObject fails and
' the report's own handling of a missing Excel runs.
Namespace Microsoft.Office.Interop.Excel

    Public Interface Application
        Property Visible As Boolean
        ReadOnly Property Workbooks As Workbooks
        ReadOnly Property ActiveWorkbook As Workbook
        ReadOnly Property Hwnd As Integer
        Sub Quit()
    End Interface

    Public Interface Workbooks
        Function OpenXML(Filename As String) As Workbook
    End Interface

    Public Interface Workbook
        Sub SaveAs(Filename As Object, FileFormat As Object)
        Sub Close()
    End Interface

End Namespace
