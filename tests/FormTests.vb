Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each job of the window, through Form1 as the program starts it. Expected numbers are worked out
''' by hand: wavelength 8.6 mm, sound at 342 m/s.
''' </summary>
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new FormTests for each test, so every test starts from a fresh Form1 in its
    ''' start state, and Dispose closes it afterwards; the assembly attribute above keeps the tests
    ''' from running in parallel.
    ''' </summary>
    Private ReadOnly Form As New Form1

    Public Sub New()
        ' As Application.Run does it: Load, then the first paint.
        Form.Show()
        ' DoEvents handles the messages queued by Show, so Load and the first paint have run
        ' before a test reads any control.
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub

    Private Function Find(Name As String) As Control
        ' Searching all children also finds controls nested inside containers; indexing the first
        ' match throws if no control has that name.
        Return Form.Controls.Find(Name, True)(0)
    End Function

    Private Sub SetValue(Name As String, Value As Decimal)
        CType(Find(Name), NumericUpDown).Value = Value
        ' Pending messages from the value change are handled before the caller checks labels or
        ' pictures.
        Application.DoEvents()
    End Sub

    Private Sub Scroll(Value As Integer)
        ' Dragging the thumb sets Value and raises Scroll.
        Dim Bar = CType(Find("vsDistance"), VScrollBar)
        Bar.Value = Value
        ' Setting Value alone does not raise Scroll. OnScroll is protected, so reflection calls it
        ' with a ThumbPosition event, as a drag of the thumb would.
        GetType(ScrollBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Bar, {New ScrollEventArgs(ScrollEventType.ThumbPosition, Value)})
    End Sub

    Private Function Field(Name As String) As Bitmap
        ' Returns the BackgroundImage, the picture the form rendered into the box, without
        ' anything drawn over it while painting.
        Return CType(CType(Find(Name), PictureBox).BackgroundImage, Bitmap)
    End Function

    Private Function Drawn(Name As String) As Bitmap
        Dim Box = Find(Name)
        Dim Bmp As New Bitmap(Box.Width, Box.Height)
        ' Unlike Field, this captures the box as painted, so drawing done in its Paint handlers is
        ' included.
        Box.DrawToBitmap(Bmp, Box.ClientRectangle)
        Return Bmp
    End Function

    Private Shared Function SamePixels(a As Bitmap, b As Bitmap) As Boolean
        ' Only the size of a is used, so b must be at least as large.
        For x = 0 To a.Width - 1
            For y = 0 To a.Height - 1
                If a.GetPixel(x, y) <> b.GetPixel(x, y) Then Return False
            Next
        Next
        Return True
    End Function

    Private Sub AssertAngleAndDelay(Angle As Double, Delay As Double)
        Assert.Equal(Angle.ToString("0.0"), Find("lblRichtungswinkel").Text)
        Assert.Equal(Delay.ToString("0.0"), Find("lblTimeShift").Text)
    End Sub

    <Fact>
    Public Sub StartShowsTenEmittersSteeredByThirtyPercent()
        Assert.Equal("Phased Array Simulation", Form.Text)
        Assert.Equal(10D, CType(Find("nuTransmitterCount"), NumericUpDown).Value)
        Assert.Equal(15D, CType(Find("nuDistance"), NumericUpDown).Value)
        ' asin(0.3 * 8.6 / 15) = 9.90°; 0.3 * 8.6 mm / 342 m/s = 7.54 μs.
        AssertAngleAndDelay(9.9, 7.5)
        Assert.Equal("150 cm", Find("lblDistance").Text)
        Assert.NotNull(Field("pbWorld"))
    End Sub

    <Fact>
    Public Sub OneEmitterMakesTheArrayDrawLikeTheSingleEmitter()
        Assert.False(SamePixels(Field("pbWorld"), Field("pbSingle")))
        Assert.False(SamePixels(Drawn("pbDirectivity"), Drawn("pbDirectiveSingle")))
        SetValue("nuTransmitterCount", 1)
        Assert.True(SamePixels(Field("pbWorld"), Field("pbSingle")))
        Assert.True(SamePixels(Drawn("pbDirectivity"), Drawn("pbDirectiveSingle")))
    End Sub

    <Fact>
    Public Sub SpacingSetsTheAngle()
        SetValue("nuDistance", 30)
        ' asin(0.3 * 8.6 / 30) = 4.93°; the delay does not depend on the spacing.
        AssertAngleAndDelay(4.9, 7.5)
    End Sub

    <Fact>
    Public Sub PhaseShiftSetsAngleAndDelay()
        SetValue("nuPhaseShift", -50)
        ' asin(-0.5 * 8.6 / 15) = -16.66°; -0.5 * 8.6 mm / 342 m/s = -12.57 μs.
        AssertAngleAndDelay(-16.7, -12.6)
        SetValue("nuPhaseShift", 0)
        AssertAngleAndDelay(0, 0)
    End Sub

    <Theory>
    <InlineData(30, 1)>
    <InlineData(-30, -1)>
    Public Sub BeamTurnsToTheSideOfTheShift(Shift As Integer, Side As Integer)
        SetValue("nuPhaseShift", Shift)
        ' A row near the top, about 1900 mm above the array. The white guide rays and the green
        ' lines are left out.
        Dim Bmp = Field("pbWorld")
        Dim Row = Bmp.Height \ 20
        Dim Brightest = 0
        For x = 0 To Bmp.Width - 1
            Dim c = Bmp.GetPixel(x, Row)
            ' Pixels with any green are skipped, which keeps out the white rays and green lines.
            ' Brightest moves only on a strictly redder pixel, so of equal reds the leftmost
            ' column wins.
            If c.G = 0 AndAlso c.R > Bmp.GetPixel(Brightest, Row).R Then Brightest = x
        Next
        ' A positive shift must put the brightest column right of the centre column (sign 1), a
        ' negative one left of it (sign -1).
        Assert.Equal(Side, Math.Sign(Brightest - Bmp.Width \ 2))
    End Sub

    <Fact>
    Public Sub ScrollingSetsTheDistanceDownToTwoCentimetres()
        Scroll(120)
        Assert.Equal("80 cm", Find("lblDistance").Text)
        Dim Bar = CType(Find("vsDistance"), VScrollBar)
        ' The largest value a user can scroll to is Maximum - LargeChange + 1, and that end gives
        ' the shortest distance.
        Scroll(Bar.Maximum - Bar.LargeChange + 1)
        Assert.Equal("2 cm", Find("lblDistance").Text)
    End Sub
End Class
