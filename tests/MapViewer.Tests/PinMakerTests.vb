Imports System.Drawing
Imports Xunit

''' <summary>
''' The marker bitmaps that ucMapForm puts on the map (soil-class pins of SchlaegeBoden, field
''' numbers, the point of ucSkizzenErstellen, route plates). ucMapForm itself is a WPF
''' UserControl and cannot load without PresentationFramework; PinMaker is plain GDI+.
''' </summary>
Public Class PinMakerTests

    Private ReadOnly Maker As New MapViewer.PinMaker

    Private Shared Function Pixel(img As Image, x As Integer, y As Integer) As Integer
        Return CType(img, Bitmap).GetPixel(x, y).ToArgb
    End Function

    <Fact>
    Public Sub SoilClassPin_TwoClasses_SplitsCircleLeftFirstRightSecond()
        ' "CD" is what AddSchlagBU writes for P class C and K class D.
        Dim pin = Maker.CreatPin("CD")
        Assert.Equal(New Size(29, 39), pin.Size)
        Assert.Equal(Color.LimeGreen.ToArgb, Pixel(pin, 5, 22))
        Assert.Equal(Color.Yellow.ToArgb, Pixel(pin, 23, 22))
    End Sub

    <Fact>
    Public Sub SoilClassPin_ThreeClasses_ThirdClassFillsTheBottom()
        ' P, K and Mg classes: A, B and E.
        Dim pin = Maker.CreatPin("ABE")
        Assert.Equal(New Size(29, 39), pin.Size)
        Assert.Equal(Color.DarkBlue.ToArgb, Pixel(pin, 4, 18))
        Assert.Equal(Color.SteelBlue.ToArgb, Pixel(pin, 25, 12))
        Assert.Equal(Color.Red.ToArgb, Pixel(pin, 20, 24))
    End Sub

    <Fact>
    Public Sub TextPin_NoClassLetters_IsPlainPinFilledByKind()
        ' "AF": F is no class for the split pin; numbers are field numbers; "●" marks a captured
        ' point; an up pin marks a joining point (SchlagZusammenlegen).
        Dim plain = Maker.CreatPin("AF")
        Assert.Equal(25, plain.Height)
        Assert.Equal(Color.LightGreen.ToArgb, Pixel(plain, 1, 3))
        Assert.Equal(Color.LightGreen.ToArgb, Pixel(Maker.CreatPin("12"), 1, 3))
        Assert.Equal(Color.Yellow.ToArgb, Pixel(Maker.CreatPin("●"), 1, 3))
        Assert.Equal(Color.LightSalmon.ToArgb, Pixel(Maker.CreatPin("P1", True), 2, 22))
    End Sub

    <Fact>
    Public Sub TextPin_LongText_WidensThePin()
        Dim pin = Maker.CreatPin("Weizen Nord 12")
        Assert.True(pin.Width > 25, $"width {pin.Width}")
        Assert.Equal(pin.Width, pin.Height)
    End Sub

    <Fact>
    Public Sub RoutePlate_IsRoundAtLeast19PixelsAndGrowsWithText()
        Dim small = Maker.CreatePlakete("7")
        Assert.Equal(New Size(19, 19), small.Size)
        Assert.Equal(Color.LightGoldenrodYellow.ToArgb, Pixel(small, 3, 9))
        Assert.Equal(0, Pixel(small, 0, 0))
        Assert.True(Maker.CreatePlakete("12345678").Width > 19)
    End Sub

End Class
