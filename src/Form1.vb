' Simulates the combined wave field of a row of transmitters and compares it with a single
' transmitter at the origin. Changes to count, spacing or phase step go through Calculate, which
' rebuilds the row, updates the angle and time labels and invalidates the cached field image.
' Paint handlers draw that field as a colour map and a polar directivity curve sampled at the
' distance Rspl, which the scrollbar sets. In both, each point sums the wave vectors of all
' transmitters, with transmitter n shifted by n times PhaseShift, and divides the amplitude by the
' transmitter count.
Option Explicit On
Option Strict On

Imports System.Math

Public Class Form1
    Private UsArray As New List(Of Transmitter)
    Private UsSingle As New List(Of Transmitter)

    Private pbWorldBackgroundBitmap As Image = Nothing
    Private pbSingleBackgroundBitmap As Image = Nothing

    Private Rspl As Single = 1500

    Private ScaledLeft As Single
    Private ScaledRight As Single

    Private Const StepWidth As Single = 5

    ''' <summary>
    ''' Phase step in radians between neighbouring transmitters. The default is 30 percent of a
    ''' cycle, and Calculate overwrites it from the spin box.
    ''' </summary>
    Private PhaseShift As Double = 0.3 * 2 * PI

    Private Initialized As Boolean = False

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ScaledLeft = pbWorld.Origin.X
        ScaledRight = pbWorld.ScaledRight

        UsSingle.Add(New Transmitter(0.0F))
        nuDistance.Value = 15
        nuTransmitterCount.Value = 10

        ' The spin-box assignments above raise ValueChanged, but Calculate returns early until
        ' this flag is set. The explicit call below then builds the row once.
        Initialized = True

        Calculate()
        ' Passing Nothing runs the scroll handler only to derive Rspl and its label from the
        ' scrollbar's initial position.
        vsDistance_Scroll(Nothing, Nothing)
    End Sub

    Private Sub Calculate()
        If Not Initialized Then Return

        UsArray = New List(Of Transmitter)

        ' Centres the row on x = 0. For 10 transmitters spaced 15 apart, p = -(9/2·15) = -67.5,
        ' giving positions -67.5, -52.5 … 67.5.
        Dim p As Single = -CSng((nuTransmitterCount.Value - 1) / 2 * nuDistance.Value)
        PhaseShift = nuPhaseShift.Value * PI * 2 / 100

        ' Steering angle in degrees from asin(phase fraction · Lambda / spacing). If that argument
        ' leaves -1..1, Asin returns NaN and the label shows it.
        Dim r As Double = Asin(nuPhaseShift.Value / 100 * Transmitter.Lambda / nuDistance.Value) * 180 / PI
        lblRichtungswinkel.Text = r.ToString("0.0")
        lblTimeShift.Text = (nuPhaseShift.Value / 100 * Transmitter.Lambda / 1000 / Transmitter.c * 1000000).ToString("0.0")

        For x As Decimal = 0 To nuTransmitterCount.Value - 1
            UsArray.Add(New Transmitter(p + CSng(x * nuDistance.Value)))
        Next

        ' Dropping the cache forces pbWorld_Paint to recompute the field for the new row.
        pbWorldBackgroundBitmap = Nothing
        pbWorld.Refresh()
        pbDirectivity.Refresh()
    End Sub

    Public Function DrawSblField(Size As Size, ScaledSize As SizeF, Origin As PointF, Transmitters As List(Of Transmitter)) As Bitmap
        Dim ScaledY1 As Single = Origin.Y + ScaledSize.Height
        Dim sbmp As New ScaledBitmap(Size, ScaledSize, Origin)

        ' Rows start at y = 0 rather than Origin.Y. Columns use pbWorld's horizontal range for
        ' either picture box.
        For y As Single = 0 To ScaledY1 Step StepWidth
            For x As Single = ScaledLeft To ScaledRight Step StepWidth
                Dim v As New WaveVector

                For n As Integer = 0 To Transmitters.Count - 1
                    v = v + Transmitters(n).getWaveVector(x, y, n * PhaseShift)
                Next
                ' Red is the amplitude averaged per transmitter, scaled by 255. FromArgb accepts
                ' only 0–255.
                Dim col As Color = Color.FromArgb(CInt(v.Amplitude / Transmitters.Count * 255), 0, 0)
                Using myBrush As New SolidBrush(col)
                    sbmp.FillRectangle(myBrush, x, y, StepWidth, StepWidth, ScaledBitmap.ObjectAlignment.Center)
                End Using
            Next
        Next

        'Nullniveau
        sbmp.DrawLine(Pens.Green, ScaledLeft, 0, ScaledRight, 0)

        For Each t As Transmitter In Transmitters
            t.draw(sbmp)
        Next

        For Alpha As Double = 10 To 170 Step 10
            ' Rays from the origin to the top edge every 10°. At 90° tan is huge, so x ≈ 0
            ' (vertical); at 45°, x = ScaledY1.
            Dim x As Single = CSng(ScaledY1 / Tan(Alpha / 180 * PI))
            sbmp.DrawLine(Pens.White, 0, 0, x, ScaledY1)
        Next
        Return sbmp.getBitmap
    End Function

    Private Sub pbWorld_Paint(sender As Object, e As PaintEventArgs) Handles pbWorld.Paint
        Cursor = Cursors.WaitCursor

        'Hintergrund Amplitude
        If pbWorldBackgroundBitmap Is Nothing Then
            pbWorldBackgroundBitmap = DrawSblField(pbWorld.Size, pbWorld.ScaledSize, pbWorld.Origin, UsArray)
        End If
        pbWorld.BackgroundImage = pbWorldBackgroundBitmap

        Using myPen As New Pen(Color.LightGreen, 5)
            pbWorld.DrawLine(myPen, ScaledLeft, Rspl, ScaledRight, Rspl)
        End Using

        Cursor = Cursors.Default
    End Sub


    Private Sub pbSingle_Paint(sender As Object, e As PaintEventArgs) Handles pbSingle.Paint
        Cursor = Cursors.WaitCursor

        ' Built once and never cleared: with one transmitter n is always 0, so PhaseShift cannot
        ' change this field.
        If pbSingleBackgroundBitmap Is Nothing Then
            pbSingleBackgroundBitmap = DrawSblField(pbSingle.Size, pbSingle.ScaledSize, pbSingle.Origin, UsSingle)
        End If
        pbSingle.BackgroundImage = pbSingleBackgroundBitmap

        Using myPen As New Pen(Color.LightGreen, 5)
            pbSingle.DrawLine(myPen, ScaledLeft, Rspl, ScaledRight, Rspl)
        End Using

        Cursor = Cursors.Default
    End Sub

    Public Sub DrawDirective(ScaledPictureBox As CalmevioScaledPictureBox, Transmitters As List(Of Transmitter))
        Dim RadLength As Double = 500

        ' Five reference rings at radii 100–500; centre alignment puts each ring's middle at the
        ' origin.
        For r As Single = 100 To 500 Step 100
            ScaledPictureBox.DrawScaledEllipse(Pens.LightBlue, 0, 0, 2 * r, 2 * r, CalmevioScaledPictureBox.ObjectAlignment.Center)
        Next

        For Alpha As Double = 10 To 170 Step 10
            Dim x As Single = CSng(ScaledPictureBox.ScaledTop / Tan(Alpha / 180 * PI))
            ScaledPictureBox.DrawLine(Pens.LightGreen, 0, 0, x, ScaledPictureBox.ScaledTop)
        Next

        'Scan Skale Winkel

        Dim PointList As New List(Of PointF)
        ' 361 samples across the half circle of radius Rspl, each summing the row's contributions
        ' at that point.
        For phi As Double = 0 To 180 Step 0.5
            Dim phi_rad As Double = phi / 180.0 * PI
            Dim x As Double = Rspl * Cos(phi_rad)
            Dim y As Double = Rspl * Sin(phi_rad)

            Dim v As New WaveVector
            For n As Integer = 0 To Transmitters.Count - 1
                v = v + Transmitters(n).getWaveVector(x, y, n * PhaseShift)
            Next

            ' The averaged amplitude times RadLength becomes the plotted radius at that angle.
            Dim l As Double = v.Amplitude / Transmitters.Count

            x = RadLength * l * Cos(phi_rad)
            y = RadLength * l * Sin(phi_rad)
            PointList.Add(New PointF(CSng(x), CSng(y)))
        Next
        ScaledPictureBox.DrawLines(Pens.Black, PointList.ToArray)
    End Sub


    Private Sub pbDirectivity_Paint(sender As Object, e As PaintEventArgs) Handles pbDirectivity.Paint
        DrawDirective(pbDirectivity, UsArray)
    End Sub

    Private Sub pbDirectiveSingle_Paint(sender As Object, e As PaintEventArgs) Handles pbDirectiveSingle.Paint
        DrawDirective(pbDirectiveSingle, UsSingle)
    End Sub

    Private Sub vsDistance_Scroll(sender As Object, e As ScrollEventArgs) Handles vsDistance.Scroll
        ' Thumb at 0 gives 2000 and 198 gives 20; beyond that the value is clamped to 20. Dividing
        ' by 10 gives the centimetre label, so 2000 shows "200 cm".
        Rspl = (200 - vsDistance.Value) * 10
        If Rspl < 20 Then Rspl = 20
        lblDistance.Text = CInt(Rspl / 10).ToString & " cm"
        pbWorld.Refresh()
        pbSingle.Refresh()
        pbDirectivity.Refresh()
        pbDirectiveSingle.Refresh()
    End Sub

    ''' <summary>
    ''' Each spin-box change rebuilds the whole row and repaints the field and directivity.
    ''' </summary>
    Private Sub nuTransmitterCount_ValueChanged(sender As Object, e As EventArgs) Handles nuTransmitterCount.ValueChanged
        Calculate()
    End Sub

    Private Sub nuDistance_ValueChanged(sender As Object, e As EventArgs) Handles nuDistance.ValueChanged
        Calculate()
    End Sub

    Private Sub nuPhaseShift_ValueChanged(sender As Object, e As EventArgs) Handles nuPhaseShift.ValueChanged
        Calculate()
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

End Class
