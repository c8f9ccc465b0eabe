Imports System.ComponentModel

Public Class RulesTests
    ''' <summary>
    ''' With a precision of 3, both values are rounded to three decimal places before they are
    ''' compared.
    ''' </summary>
    Private Shared Sub AssertNear(Expected As PointF, Actual As PointF)
        Assert.Equal(Expected.X, Actual.X, 3)
        Assert.Equal(Expected.Y, Actual.Y, 3)
    End Sub

    <Fact>
    Public Sub WaveVectorsAddByPhase()
        ' Equal phases add to twice the amplitude, and phases π apart cancel to zero.
        Assert.Equal(2, (New WaveVector(1, 0.5) + New WaveVector(1, 0.5)).Amplitude, 9)
        Assert.Equal(0, (New WaveVector(1, 0) + New WaveVector(1, Math.PI)).Amplitude, 9)
    End Sub

    <Fact>
    Public Sub EmitterIsStrongestAboveAndAlikeLeftAndRight()
        Dim t As New Transmitter(20)
        ' The constructor value acts as the emitter's x position. Straight above it, at x 20, the
        ' weight is the full 1.
        Assert.Equal(1, t.WinkelAbhängigkeit(20, 100), 9)
        ' Along the axis (-1.7544 (π/2)^4 + 7.0738 (π/2)^3 - 8.1318 (π/2)^2 - 0.0356 π/2 + 3.5304) / 3.5304.
        Assert.Equal(0.0412, t.WinkelAbhängigkeit(1000, 0), 3)
        ' At the same height, x 50 and x -10 both lie 30 to the side of 20, so they must get the
        ' same weight.
        Assert.Equal(t.WinkelAbhängigkeit(50, 70), t.WinkelAbhängigkeit(-10, 70), 9)
    End Sub

    <Fact>
    Public Sub EmitterPhaseGrowsByTwoPiPerWavelength()
        Dim t As New Transmitter(0)
        Dim v = t.getWaveVector(0, 100, 0)
        ' 108.6 is one 8.6 wavelength beyond 100, so the phase comes round to the same value and
        ' the two vectors add to 2.
        Assert.Equal(2, (v + t.getWaveVector(0, 108.6, 0)).Amplitude, 9)
        ' 104.3 is half a wavelength further, so the phases differ by π and cancel.
        Assert.Equal(0, (v + t.getWaveVector(0, 104.3, 0)).Amplitude, 9)
        ' The third argument adds a phase of its own: π at the same distance cancels too.
        Assert.Equal(0, (v + t.getWaveVector(0, 100, Math.PI)).Amplitude, 9)
    End Sub

    <Fact>
    Public Sub ScaledBitmapMapsPointsToPixelsAndBack()
        Dim sbmp As New ScaledBitmap(New Size(200, 100), New SizeF(20, 10), New PointF(0, 0))
        ' Each unit is 10 pixels. x is 5 × 10 = 50, and y counts up from the bottom row 99, so it
        ' is 99 - 2 × 10 = 79.
        AssertNear(New PointF(50, 79), sbmp.Transform(5.0F, 2.0F))
        AssertNear(New PointF(5, 2), sbmp.InversTransform(New PointF(50, 79)))
    End Sub

    <Fact>
    Public Sub ScaledBitmapCentresAFilledRectangleOnItsPixel()
        ' Here the size is given in pixels, 10 by 10.
        Dim Bmp = Drawn(Sub(s) s.FillRectangle(Brushes.Blue, 5.0F, 2.0F, 10, 10, ScaledBitmap.ObjectAlignment.Center))
        ' (5, 2) is pixel (50, 79), so the 10 pixels run from 45 to 54 and from 74 to 83.
        For Each p In {New Point(45, 74), New Point(54, 83), New Point(50, 79)}
            Assert.Equal(Color.Blue.ToArgb, Bmp.GetPixel(p.X, p.Y).ToArgb)
        Next
        ' Each of these pixels lies one step outside an edge of the square.
        For Each p In {New Point(44, 79), New Point(55, 79), New Point(50, 73), New Point(50, 84)}
            Assert.NotEqual(Color.Blue.ToArgb, Bmp.GetPixel(p.X, p.Y).ToArgb)
        Next
    End Sub

    ' In 200x100 pixels for 20x10 units, (5, 2) is pixel (50, 79) and one unit is 10 pixels. With
    ' Standard a 10 pixel shape hangs right and down from that pixel, with Center it sits around it.
    Private Shared Sub AssertShape(Bmp As Bitmap, Blue As Point, NotBlue As Point)
        Assert.Equal(Color.Blue.ToArgb, Bmp.GetPixel(Blue.X, Blue.Y).ToArgb)
        Assert.NotEqual(Color.Blue.ToArgb, Bmp.GetPixel(NotBlue.X, NotBlue.Y).ToArgb)
    End Sub

    Private Shared Function Drawn(Draw As Action(Of ScaledBitmap)) As Bitmap
        Dim sbmp As New ScaledBitmap(New Size(200, 100), New SizeF(20, 10), New PointF(0, 0))
        Draw(sbmp)
        Return sbmp.getBitmap
    End Function

    Private Shared Function Painted(Draw As Action(Of CalmevioScaledPictureBox)) As Bitmap
        Dim Box As New CalmevioScaledPictureBox With {.Size = New Size(200, 100), .ScaledSize = New SizeF(20, 10)}
        ' DrawToBitmap paints the box without showing it, so the handler runs on that paint.
        AddHandler Box.Paint, Sub() Draw(Box)
        Dim Bmp As New Bitmap(200, 100)
        Box.DrawToBitmap(Bmp, Box.ClientRectangle)
        Return Bmp
    End Function

    <Fact>
    Public Sub ScaledBitmapAndPictureBoxShapesKeepTheCallersAlignment()
        For Each Bmp In {Drawn(Sub(s) s.FillEllipse(Brushes.Blue, New Rectangle(5, 2, 10, 10))),
                         Drawn(Sub(s) s.FillEllipse(Brushes.Blue, New RectangleF(5, 2, 10, 10))),
                         Drawn(Sub(s) s.FillScaledEllipse(Brushes.Blue, New RectangleF(5, 2, 1, 1))),
                         Painted(Sub(b) b.FillEllipse(Brushes.Blue, New Rectangle(5, 2, 10, 10))),
                         Painted(Sub(b) b.FillEllipse(Brushes.Blue, New RectangleF(5, 2, 10, 10))),
                         Painted(Sub(b) b.FillScaledEllipse(Brushes.Blue, New RectangleF(5, 2, 1, 1)))}
            ' Pixel sizes of 10 and scaled sizes of 1 unit both give an ellipse spanning 50 to 59
            ' and 79 to 88. Its middle, (55, 84), is filled, and its corner pixel (50, 79) lies
            ' outside the curve.
            AssertShape(Bmp, New Point(55, 84), New Point(50, 79))
        Next
        For Each Bmp In {Drawn(Sub(s) s.FillScaledRectangle(Brushes.Blue, 5, 2, 1, 1, ScaledBitmap.ObjectAlignment.Center)),
                         Painted(Sub(b) b.FillScaledRectangle(Brushes.Blue, 5, 2, 1, 1, CalmevioScaledPictureBox.ObjectAlignment.Center))}
            ' A centred 1 unit square spans 45 to 54 and 74 to 83, so (46, 75) is inside and (57,
            ' 86) is outside.
            AssertShape(Bmp, New Point(46, 75), New Point(57, 86))
        Next
    End Sub

    <Fact>
    Public Sub PictureBoxPaintBuildsTheTransformOfItsComments()
        Dim Box As New CalmevioScaledPictureBox With {.Size = New Size(200, 100), .ScaledSize = New SizeF(1000, 1000)}
        ' The transform is read only after a paint has run.
        Box.DrawToBitmap(New Bitmap(200, 100), Box.ClientRectangle)
        ' 1000 units across 200 pixels gives 0.2 pixels per unit. x is 500 × 0.2 = 100, and y is
        ' 99 - 500 × 0.1 = 49.
        AssertNear(New PointF(100, 49), Box.Transform(500.0F, 500.0F))
        AssertNear(New PointF(500, 500), Box.InversTransform(New PointF(100, 49)))
    End Sub

    <Fact>
    Public Sub PictureBoxExtendGrowsTheScaledSizeWhileZoomKeepsIt()
        Dim Box As New CalmevioScaledPictureBox With {.Size = New Size(200, 100), .ScaledSize = New SizeF(20, 10)}
        ' In the mode the box starts with, resizing leaves ScaledSize unchanged.
        Box.Size = New Size(400, 100)
        Assert.Equal(New SizeF(20, 10), Box.ScaledSize)
        Box.ScalingMode = CalmevioScaledPictureBox.ScalingModes.Extend
        Dim Raised = 0
        AddHandler Box.ScaleChanged, Sub() Raised += 1
        ' Width goes 400 to 800, so 20 becomes 40. Height goes 100 to 50, so 10 becomes 5. The
        ' single resize raises ScaleChanged once.
        Box.Size = New Size(800, 50)
        Assert.Equal(New SizeF(40, 5), Box.ScaledSize)
        Assert.Equal(1, Raised)
        ' A box left at the default 1000x1000 scales from that.
        Dim Fresh As New CalmevioScaledPictureBox With {.ScalingMode = CalmevioScaledPictureBox.ScalingModes.Extend}
        Fresh.Size = New Size(Fresh.Width * 2, Fresh.Height)
        Assert.Equal(New SizeF(2000, 1000), Fresh.ScaledSize)
    End Sub

    <Fact>
    Public Sub PictureBoxOriginConvertsFromTextAndBack()
        Dim Converter = TypeDescriptor.GetProperties(GetType(CalmevioScaledPictureBox))("Origin").Converter
        ' Converting with the invariant culture keeps the expected text "-500, -5" the same on any
        ' machine, and the point must survive the trip to text and back.
        Assert.Equal(New PointF(-500, -5), Converter.ConvertFromInvariantString("-500, -5"))
        Assert.Equal("-500, -5", Converter.ConvertToInvariantString(New PointF(-500, -5)))
    End Sub
End Class
