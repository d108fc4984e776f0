' Turns a block's burner data into report lines: the fuels assigned to each burner, the burners in
' a burner group, and a burner's on/off status. Each routine builds a label and a value, writes a
' comma-separated line to oFile when bYesCsvReport is set, builds a row with a CreateRow helper
' when bYesExcelReport is set, and then calls a WriteRow helper with the value followed by sWS.
' The "Sum" variants put the caller's block type and name in front as extra columns and may add a
' unit column. Each routine catches its own exceptions and shows a message box naming itself, the
' property string and the block type, so the caller carries on.
Partial Public Class Reporter

#Region "NEW Parsing Data Function, eCSVG17A"
    ''' <summary>
    ''' Emits one line per dictionary entry, with the key as the burner number and the list as the
    ''' value joined by colons; for example, key 2 with items A and B gives the CSV line "Fuels to
    ''' burner 2, A:B".
    ''' </summary>
    Sub ParseFuelToBurnersTableLine(ByRef blk As Object, ByRef str As String, ByRef IndexFuelDictionary As Dictionary(Of Integer, Generic.List(Of String)), ByRef list As List(Of String), ByRef oFile As Object)
        Dim s2 As String = "***"
        Dim s1 As String = ""
        Dim s3 As String = "" 'Units
        Dim p As String = ""
        Dim items As List(Of String)
        Dim totalItems As Integer
        Dim sColItems As String
        Dim i As Integer
        Dim i2 As Integer = 0
        Dim pair As KeyValuePair(Of Integer, List(Of String))
        pair = New KeyValuePair(Of Integer, List(Of String))
        Dim sBlkType As String = CStr(blk.TypeName)
        Dim sPath As String = CStr(blk.GetPath) & "." & str
        Try
            For Each pair In IndexFuelDictionary
                i2 = pair.Key
                items = pair.Value

                'initialize s1 and s2
                s1 = "Fuels to burner " & i2.ToString
                s2 = "Fuels to burner " & i2.ToString & ", "

                totalItems = items.Count
                sColItems = ""
                ' Puts ":" between items but not after the last one; an empty list yields an empty
                ' value, and its line is still written.
                For i = 0 To totalItems - 1
                    sColItems = sColItems & items(i)
                    If i <> totalItems - 1 Then
                        sColItems = sColItems & ":"
                    End If
                Next
                s2 = s2 & sColItems
                If bYesCsvReport Then oFile.WriteLine(s2)
                p = sColItems & sWS
                Dim s3a As String = sWS + s3
                ' This is the only Excel row here built with an empty path argument instead of
                ' sPath.
                If bYesExcelReport Then CreateRow2New(s1, sColItems, s3a, "", 14, 15, 16, 14, 3)
                WriteRow2B3(s1, p, s3a, 0)
            Next
        Catch ex As Exception
            ' An exception ends the loop, and entries already written stay in the outputs.
            MsgBox("Unhandled exception: " & ex.Message & " " & str & " in ParseFuelToBurnersTableLine, BlockType: " & blk.TypeName)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the vector resolved from str on the late-bound blk, converts each element with CInt,
    ''' and reports it as a colon-joined list for group iI, prefixed by the caller's block type and
    ''' name.
    ''' </summary>
    Sub ParseBurnersinGroupTableLineSum(ByRef sblkType1 As String, ByRef sblkName1 As String, _
                                    ByRef blk As Object, ByRef str As String, ByRef iI As Integer, ByRef oFile As Object)
        Const sDelim As String = ", "
        Dim s2 As String = "***"
        Dim s1 As String = ""
        Dim s3 As String = "" 'Units
        Dim s4 As String = sblkType1 & ", " & sblkName1 & ", "
        Dim p As String
        Dim sPath As String = ""
        Dim sUOM As String = ""

        sPath = CStr(blk.GetPath) & "." & str
        Dim sType As String = CStr(blk.TypeName)
        'initialize iVals
        Dim iVals As New List(Of Integer)
        Try
            Dim iVal As Object
            ' The resolved value must be enumerable; an element CInt cannot convert throws before
            ' anything is written, and control goes to the Catch.
            Dim vector As Object = blk.resolve(str).value
            For Each iVal In vector
                iVals.Add(CInt(iVal))
            Next
            s1 = "Burners in burner group " & iI.ToString
            s2 = "Burners in burner group " & iI.ToString & ", "
            Dim total As Integer = iVals.Count
            Dim sVal As String = ""
            ' For example, a vector of 1, 3, 4 gives sVal "1:3:4".
            For i = 0 To total - 1
                sVal = sVal & iVals(i).ToString
                If i <> total - 1 Then
                    sVal = sVal & ":"
                End If
            Next
            s2 = s2 & sVal
            ' The prefix goes on last, so the line reads "Type, Name, Burners in burner group 1,
            ' 1:3:4".
            s2 = s4 & s2
            If bYesCsvReport Then
                ' sUOM is never filled in, so when bYesUOMCol is set the line ends with an empty
                ' field after ", ".
                If bYesUOMCol = True Then s2 = s2 & sDelim & sUOM
                oFile.WriteLine(s2)
            End If
            p = sVal & sWS
            sUOM = sWS + sUOM
            ' The CSV line has already been written even for an empty group, but both row helpers
            ' are skipped when there are no burners.
            If total <> 0 Then
                If bYesExcelReport Then CreateRow4New(sblkType1, sblkName1, s1, sVal, sUOM, sPath, 14, 14, 14, 15, 16, 14, 3)
                WriteRow4(sblkType1, sblkName1, s1, p, sUOM, 0)
            End If
        Catch ex As Exception
            MsgBox("Unhandled exception: " & ex.Message & " " & str & " in ParseBurnersinGroupTableLineSum, BlockType: " & blk.TypeName)
        End Try
    End Sub

    ''' <summary>
    ''' Same as ParseBurnersinGroupTableLineSum but without the type and name columns or the unit
    ''' column, and it uses the two-column row helpers.
    ''' </summary>
    Sub ParseBurnersinGroupTableLine(ByRef blk As Object, ByRef str As String, ByRef iI As Integer, ByRef oFile As Object)
        Dim s2 As String = "***"
        Dim s1 As String = ""
        Dim s3 As String = "" 'Units
        Dim p As String
        Dim sBlkType As String = CStr(blk.TypeName)
        'initialize iVals
        Dim iVals As New List(Of Integer)
        Dim sPath As String = ""
        sPath = CStr(blk.GetPath) & "." & str
        Try
            Dim iVal As Object
            Dim vector As Object = blk.resolve(str).value
            For Each iVal In vector
                iVals.Add(CInt(iVal))
            Next
            s1 = "Burners in burner group " & iI.ToString
            s2 = "Burners in burner group " & iI.ToString & ", "
            Dim total As Integer = iVals.Count
            Dim sVal As String = ""
            For i = 0 To total - 1
                sVal = sVal & iVals(i).ToString
                If i <> total - 1 Then
                    sVal = sVal & ":"
                End If
            Next
            s2 = s2 & sVal
            If bYesCsvReport Then oFile.WriteLine(s2)
            p = sVal & sWS
            s3 = sWS + s3

            If total <> 0 Then
                If bYesExcelReport Then CreateRow2New(s1, sVal, s3, sPath, 14, 15, 16, 14, 3)
                WriteRow2B3(s1, p, s3, 0)
            End If
        Catch ex As Exception
            MsgBox("Unhandled exception: " & ex.Message & " " & str & " in ParseBurnersinGroupTableLine, BlockType: " & blk.TypeName)
        End Try
    End Sub

    ''' <summary>
    ''' Reports "On" or "Off" for burner iI from the resolved value, with the caller's block type
    ''' and name in front.
    ''' </summary>
    Sub ParseBurnerOnTableLineSum(ByRef sblkType1 As String, ByRef sblkName1 As String, _
                              ByRef blk As Object, ByRef str As String, ByRef iI As Integer, ByRef oFile As Object)
        Dim val As Object
        Dim s2 As String = "***"
        Dim s1 As String = ""
        Dim s3 As String = "" 'Units
        Dim s4 As String = sblkType1 & ", " & sblkName1 & ", "
        Dim p As String
        Dim sType As String = CStr(blk.TypeName)
        Dim sPath As String = ""
        Dim sUOM As String = ""
        sPath = CStr(blk.GetPath) & "." & str
        Dim s5 As String = "" 'exclusively to set the final op status of the burner
        Try
            val = blk.resolve(str).value
            ' Status is set only when the value is Boolean and the block type equals sBurner;
            ' otherwise s1 and s5 stay empty and s2 stays "***", so the CSV line is "Type, Name,
            ' ***" and the rows still get an empty label and value.
            If TypeOf (val) Is Boolean And sType = sBurner Then
                Dim bVal As Boolean
                bVal = val
                s1 = sBurner & " " & iI.ToString & " operational status"
                s2 = sBurner & " " & iI.ToString & " operational status, "
                If bVal Then
                    s2 = s2 & "On"
                    s5 = "On"
                Else
                    s2 = s2 & "Off"
                    s5 = "Off"
                End If

            End If
            s2 = s4 & s2
            If bYesCsvReport Then
                If bYesUOMCol = True Then s2 = s2 & ", " & sUOM
                oFile.WriteLine(s2)
            End If
            p = s5 & sWS
            sUOM = sWS + sUOM
            ' s5 carries the bare status for the row helpers, while s2 holds the full CSV text.
            If bYesExcelReport Then CreateRow4New(sblkType1, sblkName1, s1, s5, sUOM, sPath, 14, 14, 14, 15, 16, 14, 3)
            WriteRow4(sblkType1, sblkName1, s1, p, sUOM, 0)
        Catch ex As Exception
            MsgBox("Unhandled exception: " & ex.Message & " " & str & " in function ParseBurnerOnTableLineSum, BlockType: " & blk.TypeName)
        End Try
    End Sub

    ''' <summary>
    ''' The counterpart without the type and name columns; it uses the same Boolean and sBurner
    ''' check.
    ''' </summary>
    Sub ParseBurnerOnTableLine(ByRef blk As Object, ByRef str As String, ByRef iI As Integer, ByRef oFile As Object)
        Dim val As Object
        Dim s2 As String = "***"
        Dim s1 As String = ""
        Dim sVal As String = ""
        Dim s3 As String = "" 'Units
        Dim p As String
        Dim sPath As String = ""
        sPath = CStr(blk.GetPath) & "." & str
        Dim sblkType2 As String = CStr(blk.TypeName)
        Try
            val = blk.resolve(str).value
            ' If the check fails, the CSV line is just "***", and rows are still built with an
            ' empty label and value.
            If TypeOf (val) Is Boolean And sblkType2 = sBurner Then
                Dim bVal As Boolean
                bVal = val
                s1 = sBurner & " " & iI.ToString & " operational status"
                s2 = sBurner & " " & iI.ToString & " operational status, "
                If bVal Then
                    s2 = s2 & "On"
                    sVal = "On"
                Else
                    s2 = s2 & "Off"
                    sVal = "Off"
                End If
            End If
            If bYesCsvReport Then oFile.WriteLine(s2)
            p = sVal & sWS
            s3 = sWS + s3
            ' sPath is passed here, so the Excel row records where the status came from.
            If bYesExcelReport Then CreateRow2New(s1, sVal, s3, sPath, 14, 15, 16, 14, 3)
            WriteRow2B3(s1, p, s3, 0)
        Catch ex As Exception
            MsgBox("Unhandled exception: " & ex.Message & " " & str & " in function ParseBurnerOnTableLine, BlockType: " & blk.TypeName)
        End Try
    End Sub
#End Region

End Class
