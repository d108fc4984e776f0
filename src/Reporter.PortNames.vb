' Finds the model object on the far side of a stream that touches a given block, and writes
' per-burner fuel line sums to the report outputs. GetPortName pulls a name out of a reference
' string and tries several path forms through oASF.resolve until one gives a Stream. It then takes
' the end of that stream not attached to the block. When that end is itself a stream,
' TraceStreamBlock keeps walking in the same direction, recursing until it reaches a block.
' ParseFuelToBurnersTableLineSum stands apart and reads the shared flags bYesCsvReport, bYesUOMCol
' and bYesExcelReport to decide which outputs get each line.
Partial Public Class Reporter

    ''' <summary>
    ''' Returns the path of the block reached from BlockName through the named connection. When
    ''' tracing finds no block it returns the connecting stream's own path, and when no stream
    ''' resolves or parsing fails it returns an empty string. Because sSName is ByRef, the caller's
    ''' variable is overwritten with the stripped, hierarchy-qualified name.
    ''' </summary>
    Function GetPortName(ByRef sSName As String, ByRef BlockName As Object, ByRef sHierarchy As String) As String

        Dim stream As Object
        Dim sString, inStreamPath, outStreamPath, kk, stream_Name, st1 As String
        sString = ""
        inStreamPath = ""
        outStreamPath = ""

        ' kk keeps the untouched reference for the messages, since sSName is rewritten below.
        kk = sSName

        stream_Name = ""
        Try
            ' Remove drops everything up to the last '(' plus one more character, and Substring
            ' drops the character before the last ')'. For example, Connection("S1") becomes S1")
            ' and then S1. With no ')' the Substring length goes negative, and the outer Catch
            ' shows a message and returns an empty string.
            Dim ns As Integer = sSName.LastIndexOf("("c)
            sSName = sSName.Remove(0, ns + 2)
            Dim ns1 As Integer = sSName.LastIndexOf(")"c)
            sSName = sSName.Substring(0, ns1 - 1)
            'add the hierarchy to the path
            sSName = sSName.Trim()

            stream_Name = sSName

            ' With a hierarchy, the first attempt uses the qualified name, while stream_Name keeps
            ' the bare name for the fallbacks.
            If sHierarchy <> "" Then
                sSName = sHierarchy + "." + sSName
            End If

            Dim obS As Object = Nothing

            ' Each attempt discards any result that is not a Stream and swallows resolve errors,
            ' so the next form is tried. The order is the qualified name, then the bare name, then
            ' Streams("...") with the bare and the qualified name, each without and then with the
            ' hierarchy prefix.
            Try
                obS = oASF.resolve(sSName)
                If Not obS.IsKindOf("Stream") Then obS = Nothing
            Catch ex As Exception

            End Try

            If IsNothing(obS) Then
                Try
                    obS = oASF.resolve(stream_Name)
                    If Not obS.IsKindOf("Stream") Then obS = Nothing
                Catch ex As Exception

                End Try
            End If

            If IsNothing(obS) Then
                Try
                    st1 = "Streams(" + Chr(34) + stream_Name + Chr(34) + ")"
                    obS = oASF.resolve(st1)
                    If Not obS.IsKindOf("Stream") Then obS = Nothing
                Catch ex As Exception

                End Try
            End If

            If IsNothing(obS) Then
                Try
                    st1 = sHierarchy + ".Streams(" + Chr(34) + stream_Name + Chr(34) + ")"
                    obS = oASF.resolve(st1)
                    If Not obS.IsKindOf("Stream") Then obS = Nothing
                Catch ex As Exception

                End Try
            End If

            If IsNothing(obS) Then
                Try
                    st1 = "Streams(" + Chr(34) + sSName + Chr(34) + ")"
                    obS = oASF.resolve(st1)
                    If Not obS.IsKindOf("Stream") Then obS = Nothing
                Catch ex As Exception

                End Try
            End If

            If IsNothing(obS) Then
                Try
                    st1 = sHierarchy + ".Streams(" + Chr(34) + sSName + Chr(34) + ")"
                    obS = oASF.resolve(st1)
                    If Not obS.IsKindOf("Stream") Then obS = Nothing
                Catch ex As Exception

                End Try
            End If

            ' If all six forms fail, the user is told and an empty string is returned before any
            ' connection is read.
            If IsNothing(obS) Then
                Dim s2 As String = "Nothing in function GetPortName, BlockName: " & BlockName & " Con Name: " & kk & "     Port/.Connection(*)"
                MsgBox("Unhandled situation/exception: " + s2)
                Return sString
            Else
                stream = obS
            End If

            Dim swo As String

            ' swo is the fallback result whenever the far side cannot be traced to a block.
            swo = stream.GetPath()

            Dim ConnBlPort, InTypBlk1 As Object
            Dim bInIsS, bInIsB As Boolean

            ' inStreamPath and outStreamPath hold the paths of the objects owning the stream's
            ' input and output block ports; an unconnected side leaves its path empty.
            If stream.InputConnected Then
                ConnBlPort = stream.InputBlockPort
                InTypBlk1 = ConnBlPort.Parent
                bInIsB = InTypBlk1.IsKindOf("Block")
                bInIsS = InTypBlk1.IsKindOf("Stream")
                inStreamPath = InTypBlk1.GetPath
            End If

            If stream.OutputConnected Then
                ConnBlPort = stream.OutputBlockPort
                InTypBlk1 = ConnBlPort.Parent
                bInIsB = InTypBlk1.IsKindOf("Block")
                bInIsS = InTypBlk1.IsKindOf("Stream")
                outStreamPath = InTypBlk1.GetPath
            End If

            Dim bfInF, bfOutF As Boolean
            bfInF = False
            bfOutF = False


            ' The side matching BlockName is the caller's own block, so the opposite side is
            ' taken. The flag tells TraceStreamBlock which way to keep walking: bfOutF follows
            ' outputs and bfInF follows inputs. When neither side matches, neither flag is set.
            If BlockName = inStreamPath Then 'if the block is connected to input of current Connector
                sString = outStreamPath
                bfOutF = True

            ElseIf BlockName = outStreamPath Then 'if the block is connected to output of current Connector
                sString = inStreamPath
                bfInF = True

            End If

            Dim bYesBlock, bYesStream As Boolean
            Dim StreamF As Object
            Dim strFrom As String
            bYesBlock = False
            bYesStream = False
            StreamF = Nothing
            strFrom = ""

            Try

                ' A pure block ends the search with its path, while a stream is traced further in
                ' the chosen direction.
                StreamF = oASF.resolve(sString)  'need to trace this stream back

                bYesBlock = StreamF.IsKindOf("Block")
                bYesStream = StreamF.IsKindOf("Stream")
                Dim sPathF As String = StreamF.GetPath

                If bYesBlock = True And bYesStream = False Then
                    Return sString
                ElseIf bYesBlock = False And bYesStream = True Then
                    strFrom = TraceStreamBlock(StreamF, bfInF, bfOutF) 'if a stream then need to trace back then later need to handle if a block
                End If

                ' An empty tracing result, which includes an object that is neither a pure block
                ' nor a pure stream, falls back to the connecting stream's path.
                If strFrom = "" Then 'go back to original stream connection path
                    sString = swo
                Else
                    sString = strFrom
                End If

            Catch ex As Exception
                ' Any failure in this block falls back to the stream's path without showing a
                ' message.
                sString = swo
                Dim sERR As String = ex.Message + " in function GetPortName, BlockName: " & BlockName & " Con Name: " & kk & "     Port/.Connection(*)"
            End Try

        Catch ex As Exception
            Dim sERR As String = ex.Message + " in function GetPortName, BlockName: " & BlockName & " Con Name: " & kk & "     Port/.Connection(*)"
            MsgBox("Unhandled exception: " + sERR)
        End Try

        Return sString


    End Function


    ''' <summary>
    ''' Walks from StreamF in one direction only, set by exactly one of bfInF or bfOutF being True,
    ''' and returns the path of the first block met. It returns an empty string when both or neither
    ''' flag is set, when the chosen side is unconnected, or when the neighbour is neither a pure
    ''' block nor a pure stream. StreamF is ByRef and is reassigned as the walk advances.
    ''' </summary>
    Function TraceStreamBlock(ByRef StreamF As Object, ByRef bfInF As Boolean, ByRef bfOutF As Boolean) As String

        Dim ConnBlPort, InTypBlk1 As Object
        Dim bInIsB, bInIsS As Boolean
        Dim inStreamPath As String
        Dim sStreamPath As String

        Dim outStreamPath As String
        Dim sString As String
        sString = ""
        inStreamPath = ""
        outStreamPath = ""

        sStreamPath = StreamF.GetPath()

        If bfInF = True And bfOutF = False Then
            Try

                bInIsB = False
                bInIsS = False
                If StreamF.InputConnected Then
                    ConnBlPort = StreamF.InputBlockPort
                    InTypBlk1 = ConnBlPort.Parent
                    bInIsB = InTypBlk1.IsKindOf("Block")
                    bInIsS = InTypBlk1.IsKindOf("Stream")
                    inStreamPath = InTypBlk1.GetPath
                    ' A parent that is a block and not a stream ends the walk.
                    If bInIsB = True And bInIsS = False Then
                        sString = inStreamPath
                    Else
                        ' Otherwise the neighbour's path is resolved again, and if it is a stream
                        ' the walk recurses from it with the same flags. A chain S1 -> S2 -> B1
                        ' therefore returns B1's path after one recursive call.
                        StreamF = oASF.resolve(inStreamPath)
                        bInIsB = StreamF.IsKindOf("Block")
                        bInIsS = StreamF.IsKindOf("Stream")
                        If bInIsS = True And bInIsB = False Then
                            Return TraceStreamBlock(StreamF, bfInF, bfOutF)
                        Else
                            sString = ""  'go back to original stream connection path
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Errors are shown to the user and give an empty string, which GetPortName turns
                ' back into the original stream path.
                sString = ""
                Dim sERR As String = ex.Message + " in function TraceStreamBlock, StreamIn: " + sStreamPath
                MsgBox("Unhandled exception: " + sERR)
            End Try

        ElseIf bfInF = False And bfOutF = True Then
            Try

                Dim bInOutB As Boolean = False
                Dim bInOutS As Boolean = False

                ' Mirrors the input branch, following OutputBlockPort instead of InputBlockPort.
                If StreamF.OutputConnected Then
                    ConnBlPort = StreamF.OutputBlockPort
                    InTypBlk1 = ConnBlPort.Parent
                    bInOutB = InTypBlk1.IsKindOf("Block")
                    bInOutS = InTypBlk1.IsKindOf("Stream")
                    outStreamPath = InTypBlk1.GetPath
                    If bInOutB = True And bInOutS = False Then
                        sString = outStreamPath
                    Else
                        StreamF = oASF.resolve(outStreamPath)
                        bInOutB = StreamF.IsKindOf("Block")
                        bInOutS = StreamF.IsKindOf("Stream")
                        If bInOutS = True And bInOutB = False Then
                            Return TraceStreamBlock(StreamF, bfInF, bfOutF)
                        Else
                            sString = ""  'go back to original stream connection path
                        End If
                    End If
                End If
            Catch ex As Exception
                sString = ""
                Dim sERR As String = ex.Message + " in function TraceStreamBlock, StreamIn: " + sStreamPath
                MsgBox("Unhandled exception: " + sERR)
            End Try
        End If

        Return sString

    End Function

    ''' <summary>
    ''' Writes one report line per entry in IndexFuelDictionary, whose key is the burner index and
    ''' whose list already holds each fuel's line sum. From blk, only its type name is used, and
    ''' only in the error message.
    ''' </summary>
    Sub ParseFuelToBurnersTableLineSum(ByRef sblkType1 As String, ByRef sblkName1 As String, ByRef blk As Object, ByRef str As String, _
     ByRef IndexFuelDictionary As Dictionary(Of Integer, List(Of String)), ByRef list As List(Of String), ByRef oFile As Object)

        Dim FuncName As String = "***"
        Dim sBlkFuncName As String = ""
        Dim sUOM0 As String = ""

        Dim KeyIndex As Integer = 0
        Dim fuelCount As Integer

        Dim tmpList As List(Of String)
        Dim kvp As KeyValuePair(Of Integer, List(Of String))
        kvp = Nothing

        Dim TreePart As String = ""

        Dim sBlkName As String = blk.GetPath

        Try

            ' Entries are processed in dictionary enumeration order; an empty dictionary writes
            ' nothing.
            For Each kvp In IndexFuelDictionary
                KeyIndex = kvp.Key
                tmpList = kvp.Value
                TreePart = sblkType1 + ", " + sblkName1 + ", "
                Dim sBlkType As String = blk.TypeName
                sBlkFuncName = "Fuels to burner " + KeyIndex.ToString
                FuncName = "Fuels to burner " + KeyIndex.ToString + ", "
                fuelCount = tmpList.Count
                'at this point the tmpList already contains the line sum for each Fuel
                Dim tmpListStr As String = ""
                ' Joins the fuel sums with ':' and no trailing separator. For example, key 2 with
                ' {"10","20"} gives "Fuels to burner 2, 10:20", which then becomes "T, N, Fuels to
                ' burner 2, 10:20" for type T and name N.
                For j = 0 To fuelCount - 1
                    tmpListStr = (tmpListStr & tmpList(j))
                    If j <> fuelCount - 1 Then tmpListStr = (tmpListStr & ":")
                Next
                FuncName = (FuncName & tmpListStr)
                FuncName = TreePart + FuncName 'add the hierarchy path
                ' The CSV line is written only when that report is enabled, and oFile must then be
                ' open for writing.
                If bYesCsvReport = True Then
                    ' sUOM0 stays "", so the CSV line ends with an empty unit column.
                    If bYesUOMCol = True Then FuncName = FuncName + ", " + sUOM0
                    oFile.WriteLine(FuncName)
                End If
                Dim s1a As String = tmpListStr + sWS
                Dim sUOM1 As String = sWS + sUOM0
                Dim CCAP1, CCAP2, CCAP2ND, row, row2 As Integer

                ' The Excel row is added only when enabled, with fixed layout arguments passed to
                ' CreateRow4New.
                If bYesExcelReport = True Then
                    CCAP1 = 14
                    CCAP2 = 14
                    CCAP2ND = 14
                    row = 15
                    row2 = 16
                    Dim secondRow As Integer = 14
                    CreateRow4New(sblkType1, sblkName1, sBlkFuncName, tmpListStr, sUOM1, "", CCAP1, CCAP2, CCAP2ND, row, row2, secondRow, 3)
                End If

                ' WriteRow4 runs for every entry whatever the report flags are, with sWS appended
                ' to the value and put before the unit.
                WriteRow4(sblkType1, sblkName1, sBlkFuncName, s1a, sUOM1, 0)
            Next
        Catch ex As Exception
            ' An exception ends the loop, so later burner entries are not written, and the user
            ' sees one message naming str and the block type.
            Dim s2 As String = ex.Message + " " + str + " in ParseFuelToBurnersTableLineSum, BlockType: " & blk.TypeName
            MsgBox("Unhandled exception: " + s2)
        End Try

    End Sub

End Class
