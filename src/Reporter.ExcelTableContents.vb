' Calls CreateRow1New for sTableOfContents, then CreateRow1NewLink for each sExcelTabList entry,
' in list order.
Partial Public Class Reporter

    Sub GetExcelTableContents()
        CreateRow1New(sTableOfContents, 11, 3)

        ' If sExcelTabList is empty, only the CreateRow1New call runs.
        For Each sTab As String In sExcelTabList
            CreateRow1NewLink(sTab, 17, 3)
        Next
    End Sub

End Class
