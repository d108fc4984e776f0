Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports System.IO
Partial Public Class Reporter


    Public Sub GetAllFullBlockNamesAndDictionary()
        ' Both collections are cleared so that a repeat call rebuilds them instead of failing on
        ' duplicate keys.
        AllFullBlockNames.Clear()
        FullBlockNameToBlockObjkDictionary.Clear()

        Dim BlockObj As Object
        For Each BlockName In AllFullBlockNamesByScript
            ' An exception from resolve is not caught here, and it leaves both collections partly
            ' filled.
            BlockObj = oASF.resolve(BlockName)

            '11/22/2022  The following is added since not all the objects each script depends on can be resolved
            '            The error has been reported to A Plus as Q02636381 (Case Number 15518252).
            '            If A Plus fix this, this error handling need to be removed
            Try
                ' A failure in UpdateVariables is swallowed and the block is still recorded, so
                ' every resolved name gets an entry.
                BlockObj.UpdateVariables()
            Catch ex As Exception
                '11/22/2022, no errror message is displayed
            End Try
            AllFullBlockNames.Add(BlockName)
            ' Dictionary.Add throws on a repeated name, so AllFullBlockNamesByScript must hold
            ' each name only once.
            FullBlockNameToBlockObjkDictionary.Add(BlockName, BlockObj)
        Next
    End Sub

    Public Sub GetAllFullStreamNamesAndStreamObjDictionary()
        ' AllFullStreamNames is only read here, not rebuilt, so it must be filled before this
        ' call.
        FullStremNameToStreamObjDictionary.Clear()

        Dim StreamObj As Object = Nothing
        For Each FullStreamName In AllFullStreamNames
            Try
                StreamObj = oASF.resolve(FullStreamName)
            Catch ex As Exception
                StreamObj = Nothing
                Dim msg As String = ex.Message & " in function GetAllFullStreamNamesAndStreamObjDictionary, FullStreamName: " _
                                       & FullStreamName
                MsgBox("Unhandled exception: " & msg)
            End Try
            ' A name that does not resolve gets Nothing. A repeated stream name makes Add throw
            ' here as well.
            FullStremNameToStreamObjDictionary.Add(FullStreamName, StreamObj)
        Next
    End Sub
    Public Function GetAllSFullStreamNames() As List(Of String)
        GetAllSFullStreamNames = New List(Of String)
        Dim Streams = oASF.Streams
        For Each Stream In Streams
            GetAllSFullStreamNames.Add(Stream.GetPath)
        Next

        Dim AllHierarchy As New List(Of Object)
        Dim Blocks = oASF.Blocks
        For Each Block In Blocks
            If Block.IsKindOf("Hierarchy") Then
                AllHierarchy.Add(Block)
                ' Nested hierarchies are added depth-first after their parent, so the loop below
                ' covers streams at every level.
                GetHierarchy(Block, AllHierarchy)
            End If
        Next
        For Each Hierarchy In AllHierarchy
            Dim HierarchyStreams = Hierarchy.Streams
            For Each Stream In HierarchyStreams
                GetAllSFullStreamNames.Add(Stream.GetPath)
            Next
        Next
    End Function
    Private Sub GetHierarchy(ByRef hBlock As Object, ByRef AllHierarchyObj As List(Of Object))
        Dim Blocks = hBlock.blocks
        For Each Block In Blocks
            If Block.IsKindOf("Hierarchy") Then
                AllHierarchyObj.Add(Block)
                GetHierarchy(Block, AllHierarchyObj)
            End If
        Next
    End Sub

End Class
