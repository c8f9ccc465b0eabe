' Gives a PictureBox its own user coordinate system, with the Y axis pointing up and Origin at the
' bottom-left, and draws shapes given in those units. On each runtime paint,
' ComputeTransformMatrix builds a scaled-to-pixel matrix from Origin, ScaledSize and the client
' area, then stores the paint's Graphics in _Graphics. The Transform, Draw and Fill methods read
' that matrix and Graphics, so they give correct results only during or after a paint, usually
' from a Paint handler. Resizing either rescales the drawing (Zoom) or enlarges the scaled area
' (Extend). Changes to Origin, ScaledSize or the Extend extent raise ScaleChanged.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Public Class CalmevioScaledPictureBox
    Inherits PictureBox

    ''' <summary>
    ''' Maps scaled units to client pixels. It stays the identity matrix until the first
    ''' non-design-mode paint, and it is replaced, not changed in place, on each such paint.
    ''' </summary>
    Private _TransformMatrix As New Matrix       'Transform-Matrix (Pixel Transformation)
    Private _Origin As PointF = New PointF(0, 0) 'Koordinaten des linken unteren Ecks
    ''' <summary>
    ''' Width and height of the visible scaled area. ScaledRight and ScaledTop add Origin to it. A
    ''' zero component makes the scale factors in ComputeTransformMatrix infinite.
    ''' </summary>
    Private _ScaledSize As SizeF = New SizeF(1000, 1000)
    ''' <summary>
    ''' Graphics of the paint in progress, set in OnPaint. Every Draw and Fill method draws through
    ''' it, so it is Nothing until the first paint.
    ''' </summary>
    Private _Graphics As Graphics
    ''' <summary>
    ''' Pixel size that the Extend calculation treats as the reference. A value of 0x0 means it is
    ''' unset, and the first Resize then captures the current Size.
    ''' </summary>
    Private _OrgSize As New Size(0, 0)
    ''' <summary>
    ''' Scaled size that belonged to _OrgSize. It starts at 1000x1000 because _ScaledSize is
    ''' initialised first.
    ''' </summary>
    Private _OrgScale As SizeF = _ScaledSize
    Private _ScalingMode As ScalingModes = ScalingModes.Zoom
    Private _DrawCoordinates As Boolean = True

    ''' <summary>
    ''' Zoom keeps ScaledSize fixed and stretches it over the client area. Extend grows or shrinks
    ''' ScaledSize along with the control, so pixels per scaled unit stay the same.
    ''' </summary>
    Public Enum ScalingModes
        Zoom
        Extend
    End Enum

    ''' <summary>
    ''' In the non-Scaled methods, Center subtracts half the pixel size from the mapped point. In
    ''' the Scaled methods it shifts the scaled position by half the scaled size before mapping.
    ''' </summary>
    Public Enum ObjectAlignment
        Standard 'Punkt ist linke-obere Ecke
        Center 'Punkt ist mittelpunkt
    End Enum

    ''' <summary>
    ''' Transformationsmatrix
    ''' </summary>
    <Browsable(False)>
    Public ReadOnly Property TransformMatrix() As Matrix
        Get
            ' Returns a copy, so callers cannot change or dispose the matrix that is rebuilt on
            ' each paint; the caller owns the copy.
            Return CType(_TransformMatrix.Clone, Matrix)
        End Get
    End Property

    ''' <summary>
    ''' Koordinaten des unteren linken Punktes in user-defined scaling
    ''' </summary>
    <TypeConverter(GetType(PointFConverter))>
    Public Property Origin() As PointF
        Set(ByVal value As PointF)
            ' An unchanged value skips both the repaint and the ScaleChanged event.
            If value = _Origin Then Exit Property
            _Origin = value
            Invalidate()
            OnScaleChanged()
        End Set
        Get
            Return _Origin
        End Get
    End Property

    ''' <summary>
    ''' Skalierter Bereich in user-defined scaling
    ''' Größe der rechten oberen Ecke. Wird aus dem unteren, linken Punkt (_Origin) - übergeben über Origin - addiert.
    ''' </summary>
    Public Property ScaledSize() As SizeF
        Set(ByVal value As SizeF)
            If value = _ScaledSize Then Exit Property
            _ScaledSize = value
            ' Also resets the Extend reference scale, so later Extend resizes scale from this
            ' value and not from the earlier one.
            _OrgScale = value
            Invalidate()
            OnScaleChanged()
        End Set
        Get
            Return _ScaledSize
        End Get
    End Property

    <DefaultValue(True)>
    <Description("Legt fest, ob im Design-Modus die Koordinaten der Eckpunkte eingeblendet werden sollen.")>
    Public Property DrawCoordinates As Boolean
        Get
            Return _DrawCoordinates
        End Get
        Set(ByVal value As Boolean)
            _DrawCoordinates = value
            Invalidate()
        End Set
    End Property

    <Browsable(False)>
    Public ReadOnly Property ScaledRight() As Single
        Get
            ' Right edge of the visible area in scaled units: for example, Origin.X 0 plus width
            ' 1000 gives 1000.
            Return _Origin.X + _ScaledSize.Width
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property ScaledTop() As Single
        Get
            ' Top edge in scaled units. Because Y points up, this value maps to the top pixel row.
            Return _Origin.Y + _ScaledSize.Height
        End Get
    End Property

    <DefaultValue(GetType(ScalingModes), "Zoom")>
    Public Property ScalingMode() As ScalingModes
        Get
            Return _ScalingMode
        End Get
        Set(ByVal value As ScalingModes)
            _ScalingMode = value
            ' Whenever the mode changes, the current pixel size becomes the reference for later
            ' Extend resizes.
            _OrgSize = Size
        End Set
    End Property

    ''' <summary>
    ''' Example with a 200x100 client, Origin (0,0) and ScaledSize 1000x1000: (500,500) maps to
    ''' (100,49) and (0,0) maps to (0,99).
    ''' </summary>
    Public Function Transform(ByVal x As Single, ByVal y As Single) As PointF
        Dim pts As PointF() = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(pts)
        Return pts(0)
    End Function

    ''' <summary>
    ''' TransformPoints on Point rounds the results to whole pixels.
    ''' </summary>
    Public Function Transform(ByVal x As Integer, ByVal y As Integer) As Point
        Dim pts As Point() = {New Point(x, y)}
        _TransformMatrix.TransformPoints(pts)
        Return pts(0)
    End Function

    Public Function Transform(ByVal x As Double, ByVal y As Double) As PointF
        Return Transform(CSng(x), CSng(y))
    End Function

    Public Function Transform(ByVal pt As PointF) As PointF
        Dim pts As PointF() = {pt}
        _TransformMatrix.TransformPoints(pts)
        Return pts(0)
    End Function

    Public Function Transform(ByVal pt As Point) As Point
        Dim pts As Point() = {pt}
        _TransformMatrix.TransformPoints(pts)
        Return pts(0)
    End Function

    Public Function Transform(ByVal pts As PointF()) As PointF()
        ' TransformPoints works in place, so the clone leaves the caller's array unchanged.
        Dim pt As PointF() = CType(pts.Clone(), PointF())
        _TransformMatrix.TransformPoints(pt)
        Return pt
    End Function

    Public Function Transform(ByVal pts As Point()) As Point()
        Dim pt As Point() = CType(pts.Clone(), Point())
        _TransformMatrix.TransformPoints(pt)
        Return pt
    End Function

    Public Function Transform(ByVal rct As RectangleF) As RectangleF
        Dim pts As PointF() = {rct.Location, New PointF(rct.Right, rct.Bottom)}
        _TransformMatrix.TransformPoints(pts)

        ' Because Y flips, the mapped (Right, Bottom) lies above the mapped Location, which is why
        ' the height is pts(0).Y minus pts(1).Y. Example as above: (100,500,200,100) becomes
        ' (20,49,40,10), covering scaled Y 500 down to 400.
        Return New RectangleF(pts(0).X, pts(0).Y, pts(1).X - pts(0).X, pts(0).Y - pts(1).Y)
    End Function

    Public Function Transform(ByVal rct As Rectangle) As Rectangle
        Dim pts As Point() = {rct.Location, New Point(rct.Right, rct.Bottom)}
        _TransformMatrix.TransformPoints(pts)

        Return New Rectangle(pts(0).X, pts(0).Y, pts(1).X - pts(0).X, pts(0).Y - pts(1).Y)
    End Function

    ''' <summary>
    ''' Takes the difference of two mapped corners, so Origin cancels out and only the scale
    ''' remains: for example, 500x500 becomes 100x50 under the 200x100 example.
    ''' </summary>
    Public Function Transform(ByVal Size As Size) As Size
        Dim r As Rectangle = New Rectangle(0, 0, Size.Width, Size.Height)
        r = Transform(r)
        Return New Size(r.Width, r.Height)
    End Function

    Public Function Transform(ByVal Size As SizeF) As SizeF
        Dim r As RectangleF = New RectangleF(0, 0, Size.Width, Size.Height)
        r = Transform(r)
        Return New SizeF(r.Width, r.Height)
    End Function

    ''' <summary>
    ''' Plain ratios based on the control's Width or Height and ScaledSize. They ignore Origin and
    ''' the matrix, so they work before any paint. A zero divisor yields Infinity or NaN, not an
    ''' exception.
    ''' </summary>
    Public Function TransformScaledWidthToPixelWidth(ByVal ScaledWidth As Single) As Single
        Return (ScaledWidth / ScaledSize.Width) * Width
    End Function

    Public Function TransformScaledHeightToPixelHeight(ByVal ScaledHeight As Single) As Single
        Return (ScaledHeight / ScaledSize.Height) * Height
    End Function

    Public Function TransformPixelWidthToScaledWith(ByVal PixelWidth As Single) As Single
        Return (PixelWidth / Width) * ScaledSize.Width
    End Function

    Public Function TransformPixelHeightToScaledHeight(ByVal PixelHeight As Single) As Single
        Return (PixelHeight / Height) * ScaledSize.Height
    End Function

    ''' <summary>
    ''' Maps pixels, such as mouse positions, back to scaled units by inverting a copy of the
    ''' matrix. For example, (100,49) gives (500,500) in the 200x100 example.
    ''' </summary>
    Public Function InversTransform(ByVal pt As PointF) As PointF
        Dim pts As PointF() = {pt}
        Using M = _TransformMatrix.Clone()
            M.Invert()
            M.TransformPoints(pts)
        End Using
        Return pts(0)
    End Function

    ''' <summary>
    ''' Builds the matrix in three steps: move Origin to 0, scale with a negative Y factor to flip
    ''' the axis, then shift down by Height-1. Scaled Origin.Y therefore lands on the last pixel
    ''' row, not one row below the client area.
    ''' </summary>
    Private Sub ComputeTransformMatrix()
        Dim r As Rectangle = ClientRectangle
        Dim ScaleX As Single = r.Width / _ScaledSize.Width
        Dim ScaleY As Single = -r.Height / _ScaledSize.Height

        ' Matrix holds a GDI+ handle, so the old instance is released before it is replaced.
        _TransformMatrix.Dispose()
        _TransformMatrix = New Matrix()

        _TransformMatrix.Translate(-_Origin.X, -_Origin.Y)
        _TransformMatrix.Scale(ScaleX, ScaleY, MatrixOrder.Append)
        _TransformMatrix.Translate(0, r.Height - 1, MatrixOrder.Append)
    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        ' In the designer the matrix is not rebuilt and keeps its previous value.
        If Not DesignMode Then
            ' Runs before MyBase.OnPaint, so Paint handlers raised there see the matrix for the
            ' current size.
            ComputeTransformMatrix()
        End If

        ' Stored before the base call, so Draw and Fill calls made from Paint handlers use this
        ' paint's Graphics.
        _Graphics = pe.Graphics
        MyBase.OnPaint(pe)

        ' Clears any transform that handlers left behind, so the design-time labels below are
        ' placed in raw pixels.
        pe.Graphics.ResetTransform()
        'Zusatzinformationen im Design Modus
        If DesignMode AndAlso (DrawCoordinates = True) Then
            ' Labels the four corners: Origin at bottom-left, width at bottom-right, height at
            ' top-left, and the top-right scaled coordinate at top-right.
            _Graphics.DrawString(Origin.ToString, SystemFonts.DialogFont, Brushes.Brown, 5, Height - 20)
            Dim str = "{Width=" & _ScaledSize.Width & "}"
            Dim sz = _Graphics.MeasureString(str, SystemFonts.DialogFont)
            _Graphics.DrawString(str, SystemFonts.DialogFont, Brushes.Brown, Width - sz.Width - 5, Height - sz.Height - 5)
            str = "{Height=" & _ScaledSize.Height & "}"
            sz = _Graphics.MeasureString(str, SystemFonts.DialogFont)
            _Graphics.DrawString(str, SystemFonts.DialogFont, Brushes.Brown, 5, 5)
            str = "{X=" & _ScaledSize.Width + _Origin.X & ", Y=" & _ScaledSize.Height + _Origin.Y & "}"
            sz = _Graphics.MeasureString(str, SystemFonts.DialogFont)
            _Graphics.DrawString(str, SystemFonts.DialogFont, Brushes.Brown, Width - sz.Width - 5, 5)
        End If
    End Sub

    Public Event ScaleChanged As EventHandler
    ''' <summary>
    ''' Raised by the Origin and ScaledSize setters and by Extend resizes, but not by Zoom resizes.
    ''' </summary>
    Protected Sub OnScaleChanged()
        RaiseEvent ScaleChanged(Me, New EventArgs)
    End Sub

    'New (Zeichenmethoden)
    Public Sub DrawString(ByVal Text As String, ByVal Font As Font, ByVal Brush As Brush, ByVal Position As PointF)
        ' Each drawing method saves the caller's Graphics transform, resets it to identity so that
        ' only _TransformMatrix positions the shape, draws in pixels, and then restores the saved
        ' transform. The text's top-left corner goes at the mapped point, and the font stays in
        ' pixel size.
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As PointF() = {Position}
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawString(Text, Font, Brush, Pts(0).X, Pts(0).Y)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawString(ByVal Text As String, ByVal Font As Font, ByVal Brush As Brush, ByVal Position As Point)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As Point() = {Position}
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawString(Text, Font, Brush, Pts(0).X, Pts(0).Y)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawString(ByVal Text As String, ByVal Font As Font, ByVal Brush As Brush, ByVal x As Single, ByVal y As Single)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As PointF() = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawString(Text, Font, Brush, Pts(0).X, Pts(0).Y)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawString(ByVal Text As String, ByVal Font As Font, ByVal Brush As Brush, ByVal x As Double, ByVal y As Double)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As PointF() = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawString(Text, Font, Brush, Pts(0).X, Pts(0).Y)
        _Graphics.Transform = Mtx
    End Sub

    ''' <summary>
    ''' Both endpoints are mapped, so the line follows the scaled coordinates while the pen width
    ''' stays in pixels.
    ''' </summary>
    Public Sub DrawLine(ByVal Pen As Pen, ByVal pt1 As Point, ByVal pt2 As Point)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As Point() = {pt1, pt2}
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawLine(Pen, Pts(0), Pts(1))
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawLine(ByVal Pen As Pen, ByVal pt1 As PointF, ByVal pt2 As PointF)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As PointF() = {pt1, pt2}
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawLine(Pen, Pts(0), Pts(1))
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawLine(ByVal Pen As Pen, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As Point() = {New Point(x1, y1), New Point(x2, y2)}
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawLine(Pen, Pts(0), Pts(1))
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawLine(ByVal Pen As Pen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As PointF() = {New PointF(x1, y1), New PointF(x2, y2)}
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawLine(Pen, Pts(0), Pts(1))
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawLines(ByVal Pen As Pen, ByVal points As PointF())
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        ' Cloned so that the in-place TransformPoints does not rewrite the caller's points.
        Dim Pts As PointF() = CType(points.Clone(), PointF())
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawLines(Pen, Pts)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawLines(ByVal Pen As Pen, ByVal points As Point())
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As Point() = CType(points.Clone(), Point())
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawLines(Pen, Pts)
        _Graphics.Transform = Mtx
    End Sub

    ''' <summary>
    ''' The control points are mapped first, and the curve is then fitted through them in pixel
    ''' space.
    ''' </summary>
    Public Sub DrawCurve(ByVal pen As Pen, ByVal points As Point())
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As Point() = CType(points.Clone(), Point())
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawCurve(pen, Pts)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawCurve(ByVal pen As Pen, ByVal points As PointF())
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As PointF() = CType(points.Clone(), PointF())
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawCurve(pen, Pts)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawCurve(ByVal pen As Pen, ByVal points As Point(), ByVal tension As Single)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As Point() = CType(points.Clone(), Point())
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawCurve(pen, Pts, tension)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawCurve(ByVal pen As Pen, ByVal points As PointF(), ByVal tension As Single)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As PointF() = CType(points.Clone(), PointF())
        _TransformMatrix.TransformPoints(Pts)
        _Graphics.DrawCurve(pen, Pts, tension)
        _Graphics.Transform = Mtx
    End Sub

    ''' <summary>
    ''' Only the position is scaled. Width and height are taken as pixels.
    ''' </summary>
    Public Sub DrawRectangle(ByVal pen As Pen, ByVal rect As Rectangle, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub

    Public Sub DrawRectangle(ByVal pen As Pen, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As Point() = {New Point(x, y)}
        _TransformMatrix.TransformPoints(Pts)
        ' IIf evaluates both branches and returns Object, which CType rounds. Example: a mapped X
        ' of 100 with width 11 gives 94.5, which banker's rounding turns into 94.
        Dim xnew = CType(IIf(center = ObjectAlignment.Center, Pts(0).X - width / 2.0, Pts(0).X), Integer)
        Dim ynew = CType(IIf(center = ObjectAlignment.Center, Pts(0).Y - height / 2.0, Pts(0).Y), Integer)
        _Graphics.DrawRectangle(pen, xnew, ynew, width, height)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawRectangle(ByVal pen As Pen, ByVal rect As RectangleF, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub

    ''' <summary>
    ''' As in the Integer overload, but without rounding. In Standard mode the mapped point is the
    ''' pixel top-left, so the shape extends toward lower scaled Y.
    ''' </summary>
    Public Sub DrawRectangle(ByVal pen As Pen, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As PointF() = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(Pts)
        Dim xnew = CType(IIf(center = ObjectAlignment.Center, Pts(0).X - width / 2.0F, Pts(0).X), Single)
        Dim ynew = CType(IIf(center = ObjectAlignment.Center, Pts(0).Y - height / 2.0F, Pts(0).Y), Single)
        _Graphics.DrawRectangle(pen, xnew, ynew, width, height)
        _Graphics.Transform = Mtx
    End Sub

    ''' <summary>
    ''' Same placement rules as DrawRectangle; only the size is in pixels.
    ''' </summary>
    Public Sub FillRectangle(ByVal brush As Brush, ByVal rect As Rectangle, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        FillRectangle(brush, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub

    Public Sub FillRectangle(ByVal brush As Brush, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As Point() = {New Point(x, y)}
        _TransformMatrix.TransformPoints(Pts)
        Dim xnew = CType(IIf(center = ObjectAlignment.Center, Pts(0).X - width / 2.0, Pts(0).X), Integer)
        Dim ynew = CType(IIf(center = ObjectAlignment.Center, Pts(0).Y - height / 2.0, Pts(0).Y), Integer)
        _Graphics.FillRectangle(brush, xnew, ynew, width, height)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub FillRectangle(ByVal brush As Brush, ByVal rect As RectangleF, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        FillRectangle(brush, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub

    Public Sub FillRectangle(ByVal brush As Brush, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As PointF() = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(Pts)
        Dim xnew = CType(IIf(center = ObjectAlignment.Center, Pts(0).X - width / 2.0F, Pts(0).X), Single)
        Dim ynew = CType(IIf(center = ObjectAlignment.Center, Pts(0).Y - height / 2.0F, Pts(0).Y), Single)
        _Graphics.FillRectangle(brush, xnew, ynew, width, height)
        _Graphics.Transform = Mtx
    End Sub

    ''' <summary>
    ''' Uses Transform(RectangleF), so rect.Location becomes the pixel top-left. The filled area
    ''' reaches from rect.Y down to rect.Y - rect.Height in scaled units. Center first moves
    ''' rect.Location from the centre to that corner, as in DrawScaledEllipse.
    ''' </summary>
    Public Sub FillScaledRectangle(ByVal brush As Brush, ByVal rect As RectangleF, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        ' Moves Location from the centre to the top-left corner: left by half the width, and up,
        ' meaning higher Y, by half the height.
        If center = ObjectAlignment.Center Then rect.Offset(-rect.Width / 2.0F, rect.Height / 2.0F)
        Dim pt = Transform(rect)
        _Graphics.FillRectangle(brush, pt)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub FillScaledRectangle(ByVal brush As Brush, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        FillScaledRectangle(brush, New RectangleF(x, y, width, height), center)
    End Sub

    ''' <summary>
    ''' Position is scaled and size is in pixels, with the same Center rounding as DrawRectangle.
    ''' </summary>
    Public Sub DrawEllipse(ByVal pen As Pen, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As Point() = {New Point(x, y)}
        _TransformMatrix.TransformPoints(Pts)
        Dim xnew = CType(IIf(center = ObjectAlignment.Center, Pts(0).X - width / 2.0, Pts(0).X), Integer)
        Dim ynew = CType(IIf(center = ObjectAlignment.Center, Pts(0).Y - height / 2.0, Pts(0).Y), Integer)
        _Graphics.DrawEllipse(pen, xnew, ynew, width, height)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawEllipse(ByVal pen As Pen, ByVal rect As Rectangle, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        DrawEllipse(pen, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub

    Public Sub DrawEllipse(ByVal pen As Pen, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As PointF() = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(Pts)
        Dim xnew = CType(IIf(center = ObjectAlignment.Center, Pts(0).X - width / 2.0F, Pts(0).X), Single)
        Dim ynew = CType(IIf(center = ObjectAlignment.Center, Pts(0).Y - height / 2.0F, Pts(0).Y), Single)
        _Graphics.DrawEllipse(pen, xnew, ynew, width, height)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawEllipse(ByVal pen As Pen, ByVal rect As RectangleF, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        DrawEllipse(pen, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub

    ''' <summary>
    ''' Converts to Single so that position and size are both mapped through the matrix.
    ''' </summary>
    Public Sub DrawScaledEllipse(ByVal pen As Pen, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        DrawScaledEllipse(pen, CSng(x), CSng(y), CSng(width), CSng(height), center)
    End Sub

    Public Sub DrawScaledEllipse(ByVal pen As Pen, ByVal rect As Rectangle, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        DrawScaledEllipse(pen, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub

    Public Sub DrawScaledEllipse(ByVal pen As Pen, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()

        Dim posX = CType(IIf(center = ObjectAlignment.Center, x - width / 2.0F, x), Single)
        ' Centre to top-left adds half the height because scaled Y points up. Example: centre
        ' (500,500) and size 200x100 give (400,550).
        Dim posY = CType(IIf(center = ObjectAlignment.Center, y + height / 2.0F, y), Single)

        Dim rc As New RectangleF(posX, posY, width, height)
        ' In the 200x100 client example, (400,550,200,100) becomes (80,44,40,10), whose pixel
        ' centre (100,49) is scaled (500,500).
        rc = Transform(rc)

        _Graphics.DrawEllipse(pen, rc)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub DrawScaledEllipse(ByVal pen As Pen, ByVal rect As RectangleF, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        DrawScaledEllipse(pen, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub

    ''' <summary>
    ''' Position is scaled and size is in pixels, the fill counterpart of DrawEllipse.
    ''' </summary>
    Public Sub FillEllipse(ByVal brush As Brush, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As Point() = {New Point(x, y)}
        _TransformMatrix.TransformPoints(Pts)
        Dim xnew = CType(IIf(center = ObjectAlignment.Center, Pts(0).X - width / 2.0, Pts(0).X), Integer)
        Dim ynew = CType(IIf(center = ObjectAlignment.Center, Pts(0).Y - height / 2.0, Pts(0).Y), Integer)
        _Graphics.FillEllipse(brush, xnew, ynew, width, height)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub FillEllipse(ByVal brush As Brush, ByVal rect As Rectangle, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        FillEllipse(brush, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub

    Public Sub FillEllipse(ByVal brush As Brush, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Pts As PointF() = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(Pts)
        Dim xnew = CType(IIf(center = ObjectAlignment.Center, Pts(0).X - width / 2.0F, Pts(0).X), Single)
        Dim ynew = CType(IIf(center = ObjectAlignment.Center, Pts(0).Y - height / 2.0F, Pts(0).Y), Single)
        _Graphics.FillEllipse(brush, xnew, ynew, width, height)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub FillEllipse(ByVal brush As Brush, ByVal rect As RectangleF, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        FillEllipse(brush, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub

    Public Sub FillScaledEllipse(ByVal brush As Brush, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        FillScaledEllipse(brush, CSng(x), CSng(y), CSng(width), CSng(height), center)
    End Sub

    Public Sub FillScaledEllipse(ByVal brush As Brush, ByVal rect As Rectangle, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        FillScaledEllipse(brush, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub

    ''' <summary>
    ''' Position and size are both scaled, with the same centre shift and rectangle mapping as
    ''' DrawScaledEllipse.
    ''' </summary>
    Public Sub FillScaledEllipse(ByVal brush As Brush, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Mtx = _Graphics.Transform
        _Graphics.ResetTransform()

        Dim posX = CType(IIf(center = ObjectAlignment.Center, x - width / 2.0F, x), Single)
        Dim posY = CType(IIf(center = ObjectAlignment.Center, y + height / 2.0F, y), Single)

        Dim rc As New RectangleF(posX, posY, width, height)
        rc = Transform(rc)
        _Graphics.FillEllipse(brush, rc)
        _Graphics.Transform = Mtx
    End Sub

    Public Sub FillScaledEllipse(ByVal brush As Brush, ByVal rect As RectangleF, Optional ByVal center As ObjectAlignment = ObjectAlignment.Standard)
        FillScaledEllipse(brush, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub

    ''' <summary>
    ''' A resize rebuilds the scale on the next paint. In Extend mode it also recomputes ScaledSize
    ''' first.
    ''' </summary>
    Private Sub CalmevioScaledPictureBox_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The first resize with no reference pixel size sets one, so the ratio below starts at 1.
        If _OrgSize.Width = 0 AndAlso _OrgSize.Height = 0 Then
            _OrgSize = Size
        End If

        If _ScalingMode = ScalingModes.Extend Then
            ' _OrgScale starts as the default ScaledSize, and the ScaledSize setter replaces it.
            Dim nx = _OrgScale.Width * Size.Width / _OrgSize.Width
            ' Example: _OrgScale 1000x1000 and _OrgSize 200x100; resizing to 400x100 gives
            ' ScaledSize 2000x1000, so the pixels per unit stay unchanged.
            Dim ny = _OrgScale.Height * Size.Height / _OrgSize.Height
            ' Written to the field and not through ScaledSize, so _OrgScale stays as the
            ' reference.
            _ScaledSize = New SizeF(nx, ny)
            Invalidate()
            OnScaleChanged()
            Return
        End If

        ' In Zoom mode ScaledSize stays unchanged, and the immediate repaint stretches it over the
        ' new client area.
        Refresh()
    End Sub
End Class
