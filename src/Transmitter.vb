''' <summary>
''' Models a source at (PositionX, 0). getWaveVector pairs a distance-based phase with the direction
''' factor from WinkelAbhängigkeit, and draw marks the source as a 10 x 10 pixel square centred on
''' its position.
''' </summary>
Public Class Transmitter
    Public Const HalfPI = Math.PI / 2
    Public PositionX As Single
    Public Const Width As Integer = 10
    Public Const Height As Integer = 10
    Public Const Lambda = 8.6
    Public Const c = 342

    Public Sub New(x As Single)
        PositionX = x
    End Sub
    Public Function getWaveVector(x As Double, y As Double, PhaseShift As Double) As WaveVector
        Dim Phase As Double = Math.Sqrt((PositionX - x) ^ 2 + y ^ 2) / Lambda * 2 * Math.PI + PhaseShift
        Return New WaveVector(WinkelAbhängigkeit(x, y), Phase)

    End Function
    Public Function WinkelAbhängigkeit(x As Double, y As Double) As Double
        x -= PositionX
        Dim a As Double = Math.Atan2(y, x)
        If a > HalfPI Then
            a = Math.PI - a
        End If
        a = HalfPI - a
        ' a is the angle from the vertical, folded to the right side. The result is 1 at a = 0 and
        ' about 0.04 at a = π/2.
        Return (-1.7544 * (a ^ 4) + 7.0738 * (a ^ 3) - 8.1318 * (a ^ 2) - 0.0356 * a + 3.5304) / 3.5304
    End Function
    Public Sub draw(pb As ScaledBitmap)
        pb.FillRectangle(Brushes.Blue, PositionX, 0, Width, Height, ScaledBitmap.ObjectAlignment.Center)
    End Sub
End Class
