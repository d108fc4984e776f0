' Holds an Aspen Custom Modeler application with its simulation and flowsheet, and formats numbers
' for reports to a significant-figure count. Setting Application derives the simulation and
' flowsheet references from the new application. DSigFig reads the count from the current user's
' registry, falling back to 6, and stores it in SigFig. FormatValue builds every mask from SigFig,
' so DSigFig must run before formatting for the stored count to apply.
#Region "Imports"
Imports AspenCustomModelerLibrary
Imports Microsoft.Win32
#End Region

Partial Public Class Reporter

    Private oApp As AspenCustomModelerLibrary.AspenCustomModeler
    Private oSim As AspenCustomModelerLibrary.AspenModelerSimulation
    Private oFlow As Object
    Private InternalVersion As String
    Private oGlobal As Object
    Public AllFullBlockNamesByScript As Object
    Private fsoXml As Object
    Private oXml As Object
    Private fsoExcel As Object
    Private oExcel As Object
    Private ibI As Integer
    Private isbI As Integer
    Private oASF As Object
    Public mclsWorkSheetInfo As CWorkSheetInfo

    '-------------PUBLIC PROPERTIES
    Public Property ACMObject() As AspenCustomModelerLibrary.AspenCustomModeler
        Get
            Return oApp
        End Get
        Set(ByVal value As AspenCustomModelerLibrary.AspenCustomModeler)
            oApp = value
        End Set
    End Property

    Public Property Application() As AspenCustomModelerLibrary.AspenCustomModeler
        Get
            Return oApp
        End Get
        Set(ByVal value As AspenCustomModelerLibrary.AspenCustomModeler)
            ' When an existing application is cleared, the flowsheet and simulation references are
            ' dropped with it, and a collection is forced so they are reclaimed at once.
            If (value Is Nothing) And (Not oApp Is Nothing) Then
                oFlow = Nothing
                oSim = Nothing
                oApp = Nothing
                GC.Collect()
            End If
            oApp = value
            If Not oApp Is Nothing Then
                ' The simulation and flowsheet are taken from each new application, which keeps
                ' all three references pointing at the same session.
                oSim = CType(oApp.Simulation, AspenCustomModelerLibrary.AspenModelerSimulation)
                oFlow = oSim.Flowsheet
            End If
        End Set
    End Property


    Public Declare Function GetWindowThreadProcessId Lib "user32" (ByVal hwnd As Integer, ByRef lpdwProcessId As Integer) As Integer
    Public Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer


    Private Property SigFig() As Integer
        Get
            Return mSigFig
        End Get
        Set(ByVal value As Integer)
            mSigFig = value
        End Set
    End Property

    Function DSigFig() As Integer
        Dim keyPath As String
        Dim regKey As RegistryKey
        Dim SigValues As Integer

        keyPath = "Software\\AspenTech\\AMSystem\\" & InternalVersion & "\\Settings\\Preferences"
        regKey = Registry.CurrentUser.OpenSubKey(keyPath, False)

        If Not regKey Is Nothing Then
            ' A missing SigFig value comes back as Nothing, which converts to 0. The Math.Max
            ' guards in FormatValue then keep the mask lengths at zero or more.
            SigValues = regKey.GetValue("SigFig")
            regKey.Close()
        Else
            SigValues = 6
        End If
        SigFig = SigValues
        Return SigValues
    End Function

    Function PortNameFromVarName(ByVal VarName As String)
        Dim bPos, ePos As Integer
        Dim PortName As String

        bPos = VarName.IndexOf("(")
        ePos = VarName.IndexOf(")")
        ' Skips one character after the opening parenthesis and one before the closing one. For
        ' x("F1"), bPos=1 and ePos=6, so Substring(3, 2) gives F1.
        PortName = VarName.Substring(bPos + 2, ePos - bPos - 3)
        PortNameFromVarName = PortName
    End Function

    Public Function FormatValue(ByVal value As Double) As String
        Dim CV As String = ""

        Dim FormatString As String
        Dim RoundedValue As Double
        Dim AbsValue As Double
        Dim inDecimal As Boolean

        inDecimal = True

        ' Magnitudes below 1e-6 are treated as zero, so they print as 0.0.
        If Math.Abs(value) < 1 / 1000000.0 Then
            value = 0
        End If

        FormatString = "#." & New String("#"c, Math.Max(SigFig - 1, 0)) & "e+000"
        ' Rounds to SigFig significant figures by formatting in scientific notation and parsing
        ' the result back. With SigFig 3, 1234.5 becomes 1.23e+003 and then 1230.
        RoundedValue = Convert.ToDouble(Format(value, FormatString))
        AbsValue = Math.Abs(RoundedValue)

        ' Each branch picks its mask from the magnitude of the rounded value while RoundedValue keeps
        ' the sign, so -42.5 and 42.5 take the same branch.
        If AbsValue = 0 Then
            CV = Format(RoundedValue, "0.0")
        ElseIf AbsValue < 1 / 1000.0 Then
            inDecimal = False
            ' Magnitudes below 0.001 are shown in scientific notation.
            CV = Format(RoundedValue, "#." & New String("#"c, Math.Max(SigFig - 1, 0)) & "e+00")
        ElseIf AbsValue < 1 Then
            CV = Format(RoundedValue, "0." & New String("#"c, SigFig))
        ElseIf AbsValue < 10 Then
            CV = Format(RoundedValue, "#." & New String("#"c, Math.Max(SigFig - 1, 0)))
        ElseIf AbsValue < 100 Then
            ' With SigFig 3, 42.5 uses the mask ##.# and prints 42.5.
            CV = Format(RoundedValue, "##." & New String("#"c, Math.Max(SigFig - 2, 0)))
        ElseIf AbsValue < 1000 Then
            CV = Format(RoundedValue, "###." & New String("#"c, Math.Max(SigFig - 3, 0)))
        ElseIf AbsValue < 10000 Then
            CV = Format(RoundedValue, "####." & New String("#"c, Math.Max(SigFig - 4, 0)))
        ElseIf AbsValue < 100000 Then
            CV = Format(RoundedValue, "#####." & New String("#"c, Math.Max(SigFig - 5, 0)))
        Else
            ' Magnitudes of 100000 and above are also shown in scientific notation.
            inDecimal = False
            CV = Format(RoundedValue, "#." & New String("#"c, Math.Max(SigFig - 1, 0)) & "e+00")
        End If
        ' Decimal masks drop the separator when the value is whole. With SigFig 3, 1230 prints as
        ' 1230, and this step turns it into 1230.0. The separator comes from the current culture,
        ' so it matches the one Format wrote.
        If inDecimal Then
            Dim decimalSeparator = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator
            If InStr(CV, decimalSeparator) = 0 Then
                CV = CV & String.Format("{0}0", decimalSeparator)
            End If
        End If
        Return (CV)
    End Function
End Class
