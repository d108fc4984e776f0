' Stand-in for the flowsheet host that calls Reporter: its application, simulation, flowsheet,
' blocks, variables, ports and streams. It is not the host: it holds a flowsheet loaded from a
' model file (the XML format described in README.md) and answers the calls that src/ makes.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace AspenCustomModelerLibrary

    Public Class AspenCustomModeler
        Public ReadOnly Property Simulation As AspenModelerSimulation
        Public ReadOnly Property ActiveDocument As Document
        Public Property WorkingFolder As String = Environment.CurrentDirectory

        ''' <summary>Loads the model file, as opening a document in the host does.</summary>
        Public Sub New(modelFile As String)
            Dim model As XElement = XDocument.Load(modelFile).Root
            Dim folder As String = Path.GetDirectoryName(Path.GetFullPath(modelFile))
            ActiveDocument = New Document(model.@document, Path.Combine(folder, model.@document))
            Simulation = New AspenModelerSimulation(New Flowsheet(model), folder)
        End Sub

        ''' <summary>
        ''' Writes the text to the console; in Aspen Custom Modeler, Application.Msg puts it in the
        ''' Simulation Messages window instead.
        ''' </summary>
        Public Sub Msg(text As String)
            Console.WriteLine(text)
        End Sub
    End Class

    Public Class Document
        Public ReadOnly Property Name As String
        Public ReadOnly Property FullName As String

        Friend Sub New(name As String, fullName As String)
            Me.Name = name
            Me.FullName = fullName
        End Sub
    End Class

    Public Class AspenModelerSimulation
        Public ReadOnly Property Flowsheet As Flowsheet
        ''' <summary>The model's folder; "" for a simulation that was never saved.</summary>
        Public Property Path As String

        Friend Sub New(flowsheet As Flowsheet, path As String)
            Me.Flowsheet = flowsheet
            Me.Path = path
        End Sub
    End Class

    ''' <summary>A block, a stream or the flowsheet: something that holds variables by path.</summary>
    Public MustInherit Class FlowsheetObject
        Public ReadOnly Property Name As String
        Friend ReadOnly Owner As Block
        Friend ReadOnly Variables As New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(element As XElement, owner As Block)
            Name = element.@name
            Me.Owner = owner
            For Each v As XElement In element.<Var>
                Variables.Add(v.@path, New Variable(v))
            Next
        End Sub

        Public MustOverride Function GetPath() As String
        Public MustOverride Function IsKindOf(kind As String) As Boolean

        ''' <summary>Finds a variable by path, whatever its case; raises otherwise. Blocks also find ports, blocks and streams.</summary>
        Public Overridable Function resolve(path As String) As Object
            Dim found As Variable = Nothing
            If Variables.TryGetValue(path, found) Then Return found
            Throw New ArgumentException("""" & path & """ does not exist in " & GetPath())
        End Function
    End Class

    Public Class Block
        Inherits FlowsheetObject
        Public ReadOnly Property TypeName As String
        Public ReadOnly Property Blocks As New List(Of Block)
        Public ReadOnly Property Streams As New List(Of Stream)
        Private ReadOnly mIsHierarchy As Boolean
        Private ReadOnly mPorts As New Dictionary(Of String, Port)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(element As XElement, owner As Block, connections As List(Of Stream))
            MyBase.New(element, owner)
            mIsHierarchy = element.Name.LocalName <> "Block"
            TypeName = If(element.@type, element.Name.LocalName)
            For Each child As XElement In element.Elements
                Select Case child.Name.LocalName
                    Case "Block", "Hierarchy"
                        Blocks.Add(New Block(child, Me, connections))
                    Case "Stream"
                        Streams.Add(New Stream(child, Me))
                        connections.Add(Streams.Last)
                End Select
            Next
        End Sub

        Public Overrides Function GetPath() As String
            If Owner Is Nothing OrElse Owner.Owner Is Nothing Then Return Name
            Return Owner.GetPath() & "." & Name
        End Function

        Public Overrides Function IsKindOf(kind As String) As Boolean
            Return String.Equals(kind, "Block", StringComparison.OrdinalIgnoreCase) OrElse
                (mIsHierarchy AndAlso String.Equals(kind, "Hierarchy", StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The values come from the model file, so there is nothing to recompute.</summary>
        Public Sub UpdateVariables()
        End Sub

        Friend Function GetPort(portName As String) As Port
            If Not mPorts.ContainsKey(portName) Then mPorts.Add(portName, New Port(Me, portName))
            Return mPorts(portName)
        End Function

        Public Overrides Function resolve(path As String) As Object
            If Variables.ContainsKey(path) Then Return Variables(path)
            If mPorts.ContainsKey(path) Then Return mPorts(path)
            ' Port("P1").Connection("S1").F is the variable F of stream S1 on that port.
            Dim m As Match = Regex.Match(path, "^(.+?)\.Connection\(""([^""]*)""\)\.(.+)$", RegexOptions.IgnoreCase)
            If m.Success AndAlso mPorts.ContainsKey(m.Groups(1).Value) Then
                For Each s As Stream In mPorts(m.Groups(1).Value).Streams
                    If String.Equals(s.Name, m.Groups(2).Value, StringComparison.OrdinalIgnoreCase) Then Return s.resolve(m.Groups(3).Value)
                Next
            End If
            ' Otherwise the first part names a block or Streams("S1") inside this one.
            Dim depth As Integer = 0, dot As Integer = -1
            For i As Integer = 0 To path.Length - 1
                If path(i) = "("c Then depth += 1
                If path(i) = ")"c Then depth -= 1
                If path(i) = "."c AndAlso depth = 0 Then dot = i : Exit For
            Next
            Dim head As String = If(dot = -1, path, path.Substring(0, dot))
            Dim child As FlowsheetObject = Blocks.Find(Function(b) String.Equals(b.Name, head, StringComparison.OrdinalIgnoreCase))
            Dim streamName As Match = Regex.Match(head, "^Streams\(""(.*)""\)$", RegexOptions.IgnoreCase)
            If streamName.Success Then child = Streams.Find(Function(s) String.Equals(s.Name, streamName.Groups(1).Value, StringComparison.OrdinalIgnoreCase))
            If child Is Nothing Then Return MyBase.resolve(path)
            Return If(dot = -1, child, child.resolve(path.Substring(dot + 1)))
        End Function
    End Class

    Public Class Flowsheet
        Inherits Block
        Public ReadOnly Property [Global] As GlobalSettings
        Public ReadOnly Property UserNotes As Variable

        Friend Sub New(model As XElement)
            Me.New(model, New List(Of Stream))
        End Sub

        Private Sub New(model As XElement, connections As List(Of Stream))
            MyBase.New(model, Nothing, connections)
            [Global] = New GlobalSettings(model.<Global>.FirstOrDefault)
            UserNotes = New Variable("string", model.@notes)
            ' Streams are joined once every block exists. A stream's ends name a block and one of
            ' its ports, or another stream (Streams("S1")) without a port.
            For Each stream As Stream In connections
                stream.InputBlockPort = Connect(stream, stream.Element.@from, stream.Element.@fromPort)
                stream.OutputBlockPort = Connect(stream, stream.Element.@to, stream.Element.@toPort)
            Next
        End Sub

        Private Function Connect(stream As Stream, target As String, portName As String) As Port
            If target Is Nothing Then Return Nothing
            Dim found As FlowsheetObject = resolve(target)
            If portName Is Nothing Then Return New Port(found, "")
            Dim port As Port = DirectCast(found, Block).GetPort(portName)
            port.Streams.Add(stream)
            Return port
        End Function

        ''' <summary>Utilities.GetBlockNames: the full names of all blocks at every level.</summary>
        Public Function InvokeLibraryScript(library As String, script As String) As Object
            ' Only Utilities.GetBlockNames is answered here and anything else raises, whereas the
            ' host runs whatever script the named library holds.
            If library <> "Utilities" OrElse script <> "GetBlockNames" Then Throw New ArgumentException("No script " & library & "." & script)
            Dim names As New List(Of String)
            AddBlockNames(Me, names)
            Return names.ToArray()
        End Function

        Private Shared Sub AddBlockNames(parent As Block, names As List(Of String))
            For Each b As Block In parent.Blocks
                If Not b.IsKindOf("Hierarchy") Then names.Add(b.GetPath())
                AddBlockNames(b, names)
            Next
        End Sub
    End Class

    Public Class GlobalSettings
        Public ReadOnly Property HtmlReportFile As Variable
        Public ReadOnly Property ExcelReportFile As Variable

        Friend Sub New(element As XElement)
            HtmlReportFile = New Variable("string", If(element?.@HtmlReportFile, ""))
            ExcelReportFile = New Variable("string", If(element?.@ExcelReportFile, ""))
        End Sub
    End Class

    Public Class Stream
        Inherits FlowsheetObject
        Public Property InputBlockPort As Port
        Public Property OutputBlockPort As Port
        Friend ReadOnly Element As XElement

        Friend Sub New(element As XElement, owner As Block)
            MyBase.New(element, owner)
            Me.Element = element
        End Sub

        Public ReadOnly Property InputConnected As Boolean
            Get
                Return InputBlockPort IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property OutputConnected As Boolean
            Get
                Return OutputBlockPort IsNot Nothing
            End Get
        End Property

        Public Overrides Function GetPath() As String
            Dim streamPath As String = "Streams(""" & Name & """)"
            Return If(Owner.Owner Is Nothing, streamPath, Owner.GetPath() & "." & streamPath)
        End Function

        Public Overrides Function IsKindOf(kind As String) As Boolean
            Return String.Equals(kind, "Stream", StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    ''' <summary>A port of a block, or the end of a stream that another stream joins.</summary>
    Public Class Port
        Public ReadOnly Property Parent As FlowsheetObject
        Private ReadOnly mName As String
        Friend ReadOnly Streams As New List(Of Stream)

        Friend Sub New(parent As FlowsheetObject, name As String)
            Me.Parent = parent
            mName = name
        End Sub

        ''' <summary>One entry per stream on the port, named Port("P1").Connection("S1").</summary>
        Public ReadOnly Property connection As List(Of PortConnection)
            Get
                Return Streams.ConvertAll(Function(s) New PortConnection(mName & ".Connection(""" & s.Name & """)"))
            End Get
        End Property
    End Class

    Public Class PortConnection
        Public ReadOnly Property Name As String

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    ''' <summary>
    ''' A variable with one value, in its current units.
    ''' </summary>
    Public Class Variable
        Private ReadOnly mValue As Object
        Private ReadOnly mUnits As String
        Public ReadOnly Property description As String
        Public ReadOnly Property IsParameter As Boolean
        Public ReadOnly Property Spec As String
        Public ReadOnly Property IsActiveVariable As Boolean

        Friend Sub New(kind As String, text As String)
            Select Case kind
                Case "real" : mValue = Double.Parse(text, Globalization.CultureInfo.InvariantCulture)
                Case "integer" : mValue = Integer.Parse(text)
                Case "logical" : mValue = Boolean.Parse(text)
                Case "set" : mValue = text.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                Case "string" : mValue = text
                Case Else : Throw New ArgumentException("Unknown kind of variable: " & kind)
            End Select
            IsActiveVariable = True
            Spec = "Free"
        End Sub

        Friend Sub New(element As XElement)
            Me.New(element.@kind, element.@value)
            mUnits = If(element.@units, "")
            description = If(element.@description, "")
            IsParameter = element.@parameter = "true"
            Spec = If(element.@fixed = "true", "Fixed", "Free")
            IsActiveVariable = element.@active <> "false"
        End Sub

        Public ReadOnly Property value(Optional units As String = "") As Object
            Get
                Return mValue
            End Get
        End Property

        Public ReadOnly Property Units(Optional which As String = "") As String
            Get
                Return mUnits
            End Get
        End Property
    End Class

End Namespace
