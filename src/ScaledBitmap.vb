' Maps a y-up coordinate system in scaled units onto a bitmap, and draws GDI+ shapes into that
' bitmap at scaled positions. The constructor creates the bitmap and builds one matrix from the
' pixel size, the scaled extent and the scaled point that sits on the bottom-left pixel. It then
' opens a Graphics on the bitmap. Every Transform method and every Draw or Fill method sends its
' points through that matrix. The drawing methods clear the Graphics transform, draw in pixels,
' and then restore the saved transform. Draw and Fill methods without Scaled in their name map
' only the anchor point and keep their sizes in pixels, while the Scaled ones map the whole
' rectangle.
Imports System.Drawing.Drawing2D
Public Class ScaledBitmap
    ''' <summary>
    ''' Standard treats the given point as the shape's top-left corner. Center treats it as the
    ''' shape's centre, so half the width and half the height are subtracted before drawing.
    ''' </summary>
    Public Enum ObjectAlignment
        Standard
        Center
    End Enum

    ''' <summary>
    ''' Bitmap size in pixels. Only the width and height conversion helpers read it; the matrix
    ''' reads the same values from the bitmap itself.
    ''' </summary>
    Private _Size As Size
    ''' <summary>
    ''' Extent of the drawing area in scaled units. The full bitmap width spans _ScaledSize.Width
    ''' units, and the full height spans _ScaledSize.Height units.
    ''' </summary>
    Private _ScaledSize As SizeF
    ''' <summary>
    ''' Scaled coordinate that lands on the bottom-left pixel, (0, height - 1).
    ''' </summary>
    Private _Origin As PointF
    Private _Bitmap As Bitmap
    ''' <summary>
    ''' Starts as an identity matrix only so that ComputeTransformMatrix has something to dispose
    ''' before it replaces it.
    ''' </summary>
    Private _TransformMatrix As New Matrix
    ''' <summary>
    ''' The one Graphics used by every drawing method. They reset its transform to identity while
    ''' drawing, so that points already mapped by _TransformMatrix are not transformed a second
    ''' time.
    ''' </summary>
    Private _Graphics As Graphics

    ''' <summary>
    ''' The bitmap must exist before ComputeTransformMatrix runs, because the scale factors are read
    ''' from the bitmap's width and height.
    ''' </summary>
    Public Sub New(Size As Size, ScaledSize As SizeF, Origin As PointF)
        _Size = Size
        _ScaledSize = ScaledSize
        _Origin = Origin
        _Bitmap = New Bitmap(_Size.Width, _Size.Height)
        ComputeTransformMatrix()
        _Graphics = Graphics.FromImage(_Bitmap)
    End Sub
    ''' <summary>
    ''' Returns the live bitmap rather than a copy, so it shows everything drawn so far and keeps
    ''' changing with later draws.
    ''' </summary>
    Public Function getBitmap() As Bitmap
        Return _Bitmap
    End Function
    ''' <summary>
    ''' Builds pixel = ((x - Origin.X) * ScaleX, (y - Origin.Y) * ScaleY + height - 1). The Append
    ''' order makes the origin shift happen first. Example: a 200 x 100 bitmap, a scaled size of 20
    ''' x 10 and an origin of (-10, 0) give ScaleX 10 and ScaleY -10. Scaled (0, 5) then becomes
    ''' pixel (100, 49), and the origin becomes (0, 99).
    ''' </summary>
    Private Sub ComputeTransformMatrix()
        With _Bitmap
            Dim ScaleX As Single = .Width / _ScaledSize.Width
            ' Negative so that y grows upward in scaled units while pixel rows grow downward. A
            ' scaled width or height of zero yields an infinite factor.
            Dim ScaleY As Single = -.Height / _ScaledSize.Height
            _TransformMatrix.Dispose()
            _TransformMatrix = New Matrix
            _TransformMatrix.Translate(-_Origin.X, -_Origin.Y)
            _TransformMatrix.Scale(ScaleX, ScaleY, MatrixOrder.Append)
            ' Shifts by height - 1 rather than height, so scaled y = Origin.Y falls on the last
            ' pixel row instead of one row below the bitmap.
            _TransformMatrix.Translate(0, .Height - 1, MatrixOrder.Append)

        End With
    End Sub
    ''' <summary>
    ''' Each single-point overload wraps the point in a one-element array, because
    ''' Matrix.TransformPoints works in place on arrays.
    ''' </summary>
    Public Function Transform(x As Single, y As Single) As PointF
        Dim Points() As PointF = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(Points)
        Return Points(0)
    End Function
    ''' <summary>
    ''' Point results come back as whole pixels, so any fraction the scale produces is lost.
    ''' </summary>
    Public Function Transform(x As Integer, y As Integer) As Point
        Dim Points() As Point = {New Point(x, y)}
        _TransformMatrix.TransformPoints(Points)
        Return Points(0)
    End Function
    Public Function Transform(x As Double, y As Double) As PointF
        Return Transform(CSng(x), CSng(y))
    End Function
    Public Function Transform(pt As PointF) As PointF
        Dim Points() As PointF = {pt}
        _TransformMatrix.TransformPoints(Points)
        Return Points(0)
    End Function
    Public Function Transform(pt As Point) As Point
        Dim Points() As Point = {pt}
        _TransformMatrix.TransformPoints(Points)
        Return Points(0)
    End Function
    ''' <summary>
    ''' Clones the input so the caller's array stays in scaled units; TransformPoints would
    ''' otherwise overwrite it in place.
    ''' </summary>
    Public Function Transform(pts() As PointF) As PointF()
        Dim Points() As PointF = CType(pts.Clone, PointF())
        _TransformMatrix.TransformPoints(Points)
        Return Points
    End Function
    Public Function Transform(pts() As Point) As Point()
        Dim Points() As Point = CType(pts.Clone, Point())
        _TransformMatrix.TransformPoints(Points)
        Return Points
    End Function
    ''' <summary>
    ''' Maps the corners (X, Y) and (Right, Bottom), then builds a pixel rectangle whose top-left is
    ''' the mapped (X, Y) and whose height is made positive. rct.Y therefore acts as the top edge,
    ''' and the result covers scaled y down to y - Height. With the example mapping, (0, 5, 2, 3)
    ''' becomes pixel (100, 49, 20, 30), which is scaled y 5 down to 2.
    ''' </summary>
    Public Function Transform(rct As RectangleF) As RectangleF
        Dim Points() As PointF = {rct.Location, New PointF(rct.Right, rct.Bottom)}
        _TransformMatrix.TransformPoints(Points)
        Return New RectangleF(Points(0).X, Points(0).Y, Points(1).X - Points(0).X, Points(0).Y - Points(1).Y)
    End Function
    ''' <summary>
    ''' Same construction for Integer rectangles, with the corners rounded to whole pixels.
    ''' </summary>
    Public Function Transform(rct As Rectangle) As Rectangle
        Dim Points() As Point = {rct.Location, New Point(rct.Right, rct.Bottom)}
        _TransformMatrix.TransformPoints(Points)
        Return New Rectangle(Points(0).X, Points(0).Y, Points(1).X - Points(0).X, Points(0).Y - Points(1).Y)
    End Function
    ''' <summary>
    ''' Placing the size at (0, 0) and taking the corner differences cancels the origin shift,
    ''' leaving only the scale. With the example mapping, a size of 2 x 3 becomes 20 x 30.
    ''' </summary>
    Public Function Transform(Size As Size) As Size
        Dim Rct As Rectangle
        Rct = New Rectangle(0, 0, Size.Width, Size.Height)
        Rct = Transform(Rct)
        Return New Size(Rct.Width, Rct.Height)
    End Function
    Public Function Transform(Size As SizeF) As SizeF
        Dim Rct As RectangleF
        Rct = New RectangleF(0, 0, Size.Width, Size.Height)
        Rct = Transform(Rct)
        Return New SizeF(Rct.Width, Rct.Height)
    End Function
    ''' <summary>
    ''' Applies the same factor as the matrix, computed directly and without the origin. For
    ''' example, 2 units out of 20 units across 200 pixels gives 20 pixels.
    ''' </summary>
    Public Function TransformScaledWidthToPixelWidth(ScaledWidth As Single) As Single
        Return ScaledWidth / _ScaledSize.Width * _Size.Width
    End Function
    Public Function TransformScaledHeightToPixelHeight(ScaledHeight As Single) As Single
        Return ScaledHeight / _ScaledSize.Height * _Size.Height
    End Function
    ''' <summary>
    ''' Inverse of TransformScaledWidthToPixelWidth; 20 pixels gives back 2 units in the example
    ''' mapping.
    ''' </summary>
    Public Function TransformPixelWidthToScaledWith(PixelWidth As Single) As Single
        Return PixelWidth / _Size.Width * _ScaledSize.Width
    End Function
    Public Function TransformPixelHeightToScaledHeight(PixelHeight As Single) As Single
        Return PixelHeight / _Size.Height * _ScaledSize.Height
    End Function
    ''' <summary>
    ''' Inverts a clone so that _TransformMatrix stays unchanged, and the Using block disposes the
    ''' clone. With the example mapping, pixel (100, 49) returns scaled (0, 5).
    ''' </summary>
    Public Function InversTransform(pt As PointF) As PointF
        Dim Points() As PointF = {pt}
        Using InvertierteMatrix As Matrix = _TransformMatrix.Clone
            InvertierteMatrix.Invert()
            InvertierteMatrix.TransformPoints(Points)
        End Using
        Return Points(0)
    End Function

    ''' <summary>
    ''' Only the anchor point is mapped. The text keeps its font size in pixels and is drawn
    ''' upright, with the mapped point as its top-left corner.
    ''' </summary>
    Public Sub DrawString(Text As String, Font As Font, Brush As Brush, Position As PointF)
        ' Saves the current Graphics transform so it can be restored after drawing. Every Draw and
        ' Fill method below follows this order: save, reset, draw in mapped pixels, restore.
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As PointF = {Position}
        _TransformMatrix.TransformPoints(Points)
        _Graphics.DrawString(Text, Font, Brush, Points(0))
        _Graphics.Transform = Matrix
    End Sub
    Public Sub DrawString(Text As String, Font As Font, Brush As Brush, Position As Point)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As Point = {Position}
        _TransformMatrix.TransformPoints(Points)
        _Graphics.DrawString(Text, Font, Brush, Points(0))
        _Graphics.Transform = Matrix
    End Sub
    Public Sub DrawString(Text As String, Font As Font, Brush As Brush, x As Single, y As Single)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As PointF = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(Points)
        _Graphics.DrawString(Text, Font, Brush, Points(0))
        _Graphics.Transform = Matrix
    End Sub
    Public Sub DrawString(Text As String, Font As Font, Brush As Brush, x As Double, y As Double)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As PointF = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(Points)
        _Graphics.DrawString(Text, Font, Brush, Points(0))
        _Graphics.Transform = Matrix
    End Sub
    ''' <summary>
    ''' Both end points are mapped, but the pen width stays in pixels because the Graphics transform
    ''' is identity while drawing.
    ''' </summary>
    Public Sub DrawLine(Pen As Pen, pt1 As Point, pt2 As Point)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As Point = {pt1, pt2}
        _TransformMatrix.TransformPoints(Points)
        _Graphics.DrawLine(Pen, Points(0), Points(1))
        _Graphics.Transform = Matrix
    End Sub
    Public Sub DrawLine(Pen As Pen, pt1 As PointF, pt2 As PointF)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As PointF = {pt1, pt2}
        _TransformMatrix.TransformPoints(Points)
        _Graphics.DrawLine(Pen, Points(0), Points(1))
        _Graphics.Transform = Matrix
    End Sub
    Public Sub DrawLine(Pen As Pen, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As Point = {New Point(x1, y1), New Point(x2, y2)}
        _TransformMatrix.TransformPoints(Points)
        _Graphics.DrawLine(Pen, Points(0), Points(1))
        _Graphics.Transform = Matrix
    End Sub
    Public Sub DrawLine(Pen As Pen, x1 As Single, y1 As Single, x2 As Single, y2 As Single)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As PointF = {New PointF(x1, y1), New PointF(x2, y2)}
        _TransformMatrix.TransformPoints(Points)
        _Graphics.DrawLine(Pen, Points(0), Points(1))
        _Graphics.Transform = Matrix
    End Sub
    ''' <summary>
    ''' Clones the points for the same reason as Transform(pts()), so the caller's array keeps its
    ''' scaled values.
    ''' </summary>
    Public Sub DrawLines(Pen As Pen, points() As PointF)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim TransformedPoints() As PointF = points.Clone
        _TransformMatrix.TransformPoints(TransformedPoints)
        _Graphics.DrawLines(Pen, TransformedPoints)
        _Graphics.Transform = Matrix
    End Sub
    Public Sub DrawLines(Pen As Pen, points() As Point)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim TransformedPoints() As Point = points.Clone
        _TransformMatrix.TransformPoints(TransformedPoints)
        _Graphics.DrawLines(Pen, TransformedPoints)
        _Graphics.Transform = Matrix
    End Sub
    ''' <summary>
    ''' Draws a cardinal spline through the mapped points, so the curve is shaped in pixel space.
    ''' The tension overloads pass the tension through unchanged.
    ''' </summary>
    Public Sub DrawCurve(pen As Pen, points() As Point)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim TransformedPoints() As Point = points.Clone
        _TransformMatrix.TransformPoints(TransformedPoints)
        _Graphics.DrawCurve(pen, TransformedPoints)
        _Graphics.Transform = Matrix
    End Sub
    Public Sub DrawCurve(pen As Pen, points() As PointF)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim TransformedPoints() As PointF = points.Clone
        _TransformMatrix.TransformPoints(TransformedPoints)
        _Graphics.DrawCurve(pen, TransformedPoints)
        _Graphics.Transform = Matrix
    End Sub
    Public Sub DrawCurve(pen As Pen, points() As Point, tension As Single)

        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim TransformedPoints() As Point = points.Clone
        _TransformMatrix.TransformPoints(TransformedPoints)
        _Graphics.DrawCurve(pen, TransformedPoints, tension)
        _Graphics.Transform = Matrix

    End Sub
    Public Sub DrawCurve(pen As Pen, points() As PointF, tension As Single)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim TransformedPoints() As PointF = points.Clone
        _TransformMatrix.TransformPoints(TransformedPoints)
        _Graphics.DrawCurve(pen, TransformedPoints, tension)
        _Graphics.Transform = Matrix
    End Sub
    ''' <summary>
    ''' A Rectangle resolves to the Integer overload, and a RectangleF to the Single overload.
    ''' </summary>
    Public Sub DrawRectangle(pen As Pen, rect As Rectangle, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub
    ''' <summary>
    ''' Only (x, y) is mapped; width and height are pixels and are not scaled. With Center, the
    ''' mapped point becomes the centre: a mapped point of (100, 49) with width 20 and height 10
    ''' gives a top-left of (90, 44).
    ''' </summary>
    Public Sub DrawRectangle(pen As Pen, x As Integer, y As Integer, width As Integer, height As Integer, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As Point = {New Point(x, y)}
        _TransformMatrix.TransformPoints(Points)
        ' width / 2 is a Double and IIf returns Object, so the value is converted back to Integer
        ' on assignment, which rounds the half pixel from an odd size.
        Dim x2 As Integer = IIf(center = ObjectAlignment.Center, Points(0).X - width / 2, Points(0).X)
        Dim y2 As Integer = IIf(center = ObjectAlignment.Center, Points(0).Y - height / 2, Points(0).Y)
        _Graphics.DrawRectangle(pen, x2, y2, width, height)
        _Graphics.Transform = Matrix
    End Sub
    Public Sub DrawRectangle(pen As Pen, rect As RectangleF, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub
    ''' <summary>
    ''' Same placement as the Integer overload, but the centred corner keeps its fractional half
    ''' pixel.
    ''' </summary>
    Public Sub DrawRectangle(pen As Pen, x As Single, y As Single, width As Single, height As Single, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As PointF = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(Points)
        Dim x2 As Single = IIf(center = ObjectAlignment.Center, Points(0).X - width / 2, Points(0).X)
        Dim y2 As Single = IIf(center = ObjectAlignment.Center, Points(0).Y - height / 2, Points(0).Y)
        _Graphics.DrawRectangle(pen, x2, y2, width, height)
        _Graphics.Transform = Matrix
    End Sub
    Public Sub FillRectangle(brush As Brush, rect As Rectangle, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        FillRectangle(brush, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub
    ''' <summary>
    ''' Same placement rules as DrawRectangle, filled instead of outlined; the size stays in pixels.
    ''' </summary>
    Public Sub FillRectangle(brush As Brush, x As Integer, y As Integer, width As Integer, height As Integer, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As Point = {New Point(x, y)}
        _TransformMatrix.TransformPoints(Points)
        Dim x2 As Integer = IIf(center = ObjectAlignment.Center, Points(0).X - width / 2, Points(0).X)
        Dim y2 As Integer = IIf(center = ObjectAlignment.Center, Points(0).Y - height / 2, Points(0).Y)
        _Graphics.FillRectangle(brush, x2, y2, width, height)
        _Graphics.Transform = Matrix
    End Sub
    Public Sub FillRectangle(brush As Brush, rect As RectangleF, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        FillRectangle(brush, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub
    Public Sub FillRectangle(brush As Brush, x As Single, y As Single, width As Single, height As Single, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As PointF = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(Points)
        Dim x2 As Single = IIf(center = ObjectAlignment.Center, Points(0).X - width / 2, Points(0).X)
        Dim y2 As Single = IIf(center = ObjectAlignment.Center, Points(0).Y - height / 2, Points(0).Y)
        _Graphics.FillRectangle(brush, x2, y2, width, height)
        _Graphics.Transform = Matrix
    End Sub
    ''' <summary>
    ''' The rectangle is in scaled units, and its Y is the top edge, as in Transform(RectangleF).
    ''' With Center its X and Y are the centre instead, as in DrawScaledEllipse.
    ''' </summary>
    Public Sub FillScaledRectangle(brush As Brush, rect As RectangleF, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        ' Moves left by half the width and up by half the height, because Y is the top edge and y
        ' grows upward. rect is passed ByVal, so only this copy moves. Example: a centre of (0, 5)
        ' with size 2 x 4 becomes (-1, 7, 2, 4), which covers y 7 down to 3.
        If center = ObjectAlignment.Center Then rect.Offset(-rect.Width / 2, rect.Height / 2)
        ' Maps the whole rectangle, so its size scales with the bitmap, unlike in FillRectangle.
        Dim sRect As RectangleF = Transform(rect)
        _Graphics.FillRectangle(brush, sRect)
        _Graphics.Transform = Matrix
    End Sub
    Public Sub FillScaledRectangle(brush As Brush, x As Single, y As Single, width As Single, height As Single, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        FillScaledRectangle(brush, New RectangleF(x, y, width, height), center)
    End Sub
    ''' <summary>
    ''' The ellipse's bounding box is placed at the mapped point and sized in pixels, exactly as in
    ''' DrawRectangle.
    ''' </summary>
    Public Sub DrawEllipse(pen As Pen, x As Integer, y As Integer, width As Integer, height As Integer, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As Point = {New Point(x, y)}
        _TransformMatrix.TransformPoints(Points)
        Dim x2 As Integer = IIf(center = ObjectAlignment.Center, Points(0).X - width / 2, Points(0).X)
        Dim y2 As Integer = IIf(center = ObjectAlignment.Center, Points(0).Y - height / 2, Points(0).Y)
        _Graphics.DrawEllipse(pen, x2, y2, width, height)
        _Graphics.Transform = Matrix
    End Sub
    Public Sub DrawEllipse(pen As Pen, rect As Rectangle, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        DrawEllipse(pen, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub
    Public Sub DrawEllipse(pen As Pen, x As Single, y As Single, width As Single, height As Single, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As PointF = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(Points)
        Dim x2 As Single = IIf(center = ObjectAlignment.Center, Points(0).X - width / 2, Points(0).X)
        Dim y2 As Single = IIf(center = ObjectAlignment.Center, Points(0).Y - height / 2, Points(0).Y)
        _Graphics.DrawEllipse(pen, x2, y2, width, height)
        _Graphics.Transform = Matrix
    End Sub
    Public Sub DrawEllipse(pen As Pen, rect As RectangleF, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        DrawEllipse(pen, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub
    ''' <summary>
    ''' Converts to Single and defers to the Single overload, so the bounding box is still treated
    ''' as scaled units.
    ''' </summary>
    Public Sub DrawScaledEllipse(pen As Pen, x As Integer, y As Integer, width As Integer, height As Integer, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        DrawScaledEllipse(pen, CSng(x), CSng(y), CSng(width), CSng(height), center)
    End Sub
    Public Sub DrawScaledEllipse(pen As Pen, rect As Rectangle, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        DrawScaledEllipse(pen, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub
    ''' <summary>
    ''' Unlike DrawEllipse, the bounding box is in scaled units and is mapped as a whole. The
    ''' ellipse grows with the scale and is stretched when ScaleX and the size of ScaleY differ.
    ''' </summary>
    Public Sub DrawScaledEllipse(pen As Pen, x As Single, y As Single, width As Single, height As Single, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim x2 As Single = IIf(center = ObjectAlignment.Center, x - width / 2, x)
        ' Adds half the height rather than subtracting it: Y is the top edge in y-up units, so the
        ' centre lies below it.
        Dim y2 As Single = IIf(center = ObjectAlignment.Center, y + height / 2, y)
        Dim Rect As New RectangleF(x2, y2, width, height)
        Rect = Transform(Rect)
        _Graphics.DrawEllipse(pen, Rect)
        _Graphics.Transform = Matrix
    End Sub
    Public Sub DrawScaledEllipse(pen As Pen, rect As RectangleF, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        DrawScaledEllipse(pen, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub
    ''' <summary>
    ''' Pixel-sized fill placed at the mapped point, following the same rules as DrawEllipse.
    ''' </summary>
    Public Sub FillEllipse(brush As Brush, x As Integer, y As Integer, width As Integer, height As Integer, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As Point = {New Point(x, y)}
        _TransformMatrix.TransformPoints(Points)
        Dim x2 As Integer = IIf(center = ObjectAlignment.Center, Points(0).X - width / 2, Points(0).X)
        Dim y2 As Integer = IIf(center = ObjectAlignment.Center, Points(0).Y - height / 2, Points(0).Y)
        _Graphics.FillEllipse(brush, x2, y2, width, height)
        _Graphics.Transform = Matrix
    End Sub
    Public Sub FillEllipse(brush As Brush, rect As Rectangle, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        FillEllipse(brush, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub
    Public Sub FillEllipse(brush As Brush, x As Single, y As Single, width As Single, height As Single, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim Points() As PointF = {New PointF(x, y)}
        _TransformMatrix.TransformPoints(Points)
        Dim x2 As Single = IIf(center = ObjectAlignment.Center, Points(0).X - width / 2, Points(0).X)
        Dim y2 As Single = IIf(center = ObjectAlignment.Center, Points(0).Y - height / 2, Points(0).Y)
        _Graphics.FillEllipse(brush, x2, y2, width, height)
        _Graphics.Transform = Matrix
    End Sub
    Public Sub FillEllipse(brush As Brush, rect As RectangleF, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        FillEllipse(brush, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub
    Public Sub FillScaledEllipse(brush As Brush, x As Integer, y As Integer, width As Integer, height As Integer, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        FillScaledEllipse(brush, CSng(x), CSng(y), CSng(width), CSng(height), center)
    End Sub
    Public Sub FillScaledEllipse(brush As Brush, rect As Rectangle, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        FillScaledEllipse(brush, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub
    ''' <summary>
    ''' Uses the same centre adjustment and whole-rectangle mapping as DrawScaledEllipse, filled
    ''' instead of outlined.
    ''' </summary>
    Public Sub FillScaledEllipse(brush As Brush, x As Single, y As Single, width As Single, height As Single, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        Dim Matrix As Matrix = _Graphics.Transform
        _Graphics.ResetTransform()
        Dim x2 As Single = IIf(center = ObjectAlignment.Center, x - width / 2, x)
        Dim y2 As Single = IIf(center = ObjectAlignment.Center, y + height / 2, y)
        Dim Rect As New RectangleF(x2, y2, width, height)
        Rect = Transform(Rect)
        _Graphics.FillEllipse(brush, Rect)
        _Graphics.Transform = Matrix
    End Sub
    Public Sub FillScaledEllipse(brush As Brush, rect As RectangleF, Optional center As ObjectAlignment = ObjectAlignment.Standard)
        FillScaledEllipse(brush, rect.X, rect.Y, rect.Width, rect.Height, center)
    End Sub


End Class
