Imports System.Globalization
Imports System.Threading
Imports Xunit

''' <summary>The text rules that the report rests on, which need no host.</summary>
Public Class FormattingTests
    Private ReadOnly mReporter As New Reporter()

    Public Sub New()
        ' xUnit makes a new instance for each test, so resetting the thread's culture here starts
        ' every test with "." as the decimal separator, even after a test that switched to de-DE.
        Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
    End Sub

    <Fact>
    Public Sub FormatValueLaysEachBandOutToSixFigures()
        ' Each value keeps six significant figures: 1.23456789 gives 1.23457 and 12345.678 gives
        ' 12345.7. Both 0.0005 and 123456.7 fall outside the fixed-point band and are written with
        ' an exponent.
        Assert.Equal("5e-04", mReporter.FormatValue(0.0005))
        Assert.Equal("0.5", mReporter.FormatValue(0.5))
        Assert.Equal("1.23457", mReporter.FormatValue(1.23456789))
        Assert.Equal("1234.57", mReporter.FormatValue(1234.5678))
        Assert.Equal("12345.7", mReporter.FormatValue(12345.678))
        Assert.Equal("1.23457e+05", mReporter.FormatValue(123456.7))
    End Sub

    <Fact>
    Public Sub FormatValueKeepsTheSignAndRoundsIntoTheNextBand()
        Assert.Equal("-42.5", mReporter.FormatValue(-42.5))
        Assert.Equal("-1.23457e+07", mReporter.FormatValue(-12345678))
        ' 99.99996 at six figures rounds to 100.000, so the expected text takes the next band's
        ' layout, 100.0.
        Assert.Equal("100.0", mReporter.FormatValue(99.99996))
        Assert.Equal("10.0", mReporter.FormatValue(9.9999996))
    End Sub

    <Fact>
    Public Sub FormatValueShowsTinyValuesAsZero()
        ' 3e-07 of either sign is expected as 0.0, with no minus sign kept.
        Assert.Equal("0.0", mReporter.FormatValue(0.0000003))
        Assert.Equal("0.0", mReporter.FormatValue(-0.0000003))
    End Sub

    <Fact>
    Public Sub FormatValueAppendsTheCulturesSeparatorToWholeNumbers()
        Assert.Equal("7.0", mReporter.FormatValue(7))
        ' de-DE writes the decimal separator as a comma, so a whole number gains ",0" and 12.5
        ' becomes "12,5".
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Assert.Equal("7,0", mReporter.FormatValue(7))
        Assert.Equal("12,5", mReporter.FormatValue(12.5))
    End Sub

    <Fact>
    Public Sub HeaderStringNamesTheFarEndOfAPortRow()
        ' The name after the single ":" is the far end. A path with "In(" gives From and one with
        ' "Out(" gives To, and the heading's parenthesised units are carried over, or just a
        ' trailing space when there are none.
        Assert.Equal("    From S1 (kg/s)", mReporter.HeaderString("SteamIn(""SteamIn1"").Connection(""S1"").F", "Mass flow (kg/s) : S1"))
        Assert.Equal("    To B2 ", mReporter.HeaderString("SteamOut(""SteamOut1"").Connection(""S2"").F", "Flow : B2"))
        ' "Out(" wins over "In(" in the same path.
        Assert.Equal("    To B3 ", mReporter.HeaderString("PowerIn(""P"").PowerOut(""Q"")", "Power : B3"))
        ' Not a port variable, or not exactly one ":", leaves the heading as it is.
        Assert.Equal("Flow : B2", mReporter.HeaderString("Fout", "Flow : B2"))
        Assert.Equal("Flow : B2 : X", mReporter.HeaderString("SteamIn(""SteamIn1"").F", "Flow : B2 : X"))
    End Sub

    <Fact>
    Public Sub GetIndexStringReadsTheNameBeforeTheStar()
        ' The name read is the one opening just before "(*": B in A(B(*)), with any quote in front
        ' of it kept. With no such name, as in X(*) or Pout, the result is empty.
        Assert.Equal("B", mReporter.GetIndexString("A(B(*)).X"))
        Assert.Equal("""SteamIn", mReporter.GetIndexString("SteamInTotal(""SteamIn(*)"")"))
        Assert.Equal("", mReporter.GetIndexString("X(*)"))
        Assert.Equal("", mReporter.GetIndexString("Pout"))
    End Sub

    <Fact>
    Public Sub PortNameFromVarNameReadsTheQuotedPortName()
        Assert.Equal("S1", mReporter.PortNameFromVarName("X(""S1"")"))
        Assert.Equal("SteamIn2", mReporter.PortNameFromVarName("SteamInNotes(""SteamIn2"").Value"))
    End Sub
End Class
