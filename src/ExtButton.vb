Imports System.Drawing.Drawing2D

''' <summary>
''' Button that, with VisualStyle False, paints itself: a solid fill with rounded corners, darker by
''' DimFactorHover while the pointer is over it, a border and the text centred. With VisualStyle
''' True it paints as a plain Button.
''' </summary>
Public Class ExtButton
    Inherits Button

    Public Enum eFillType
        Solid
    End Enum

    Public Enum VisualStyles
        Usa_Stile_Base
    End Enum

    ''' <summary>
    ''' Corner radii in pixels; setting All sets the four.
    ''' </summary>
    Public Class CornerRadii
        Public Property UpperLeft As Short
        Public Property UpperRight As Short
        Public Property LowerLeft As Short
        Public Property LowerRight As Short

        Public WriteOnly Property All As Short
            Set(value As Short)
                UpperLeft = value
                UpperRight = value
                LowerLeft = value
                LowerRight = value
            End Set
        End Property
    End Class

    Private _hover As Boolean

    Public Property BorderColor As Color = Color.Transparent
    Public Property ColorFillSolid As Color = SystemColors.Control
    Public ReadOnly Property Corners As New CornerRadii
    Public Property DimFactorHover As Integer
    Public Property FillType As eFillType
    ' No button of the project has an image, so the image members are only held.
    Public Property ImageMargin As Padding
    Public Property SideImageBehindText As Boolean
    Public Property VisualStyle As Boolean = True
    Public Property VisualStyleBaseStyle As VisualStyles

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        _hover = True
        Invalidate()
        MyBase.OnMouseEnter(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        _hover = False
        Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        If VisualStyle Then
            MyBase.OnPaint(e)
            Return
        End If
        Dim g As Graphics = e.Graphics
        Dim fill As Color = ColorFillSolid
        If _hover Then
            fill = Color.FromArgb(fill.A, Math.Max(0, fill.R - DimFactorHover), Math.Max(0, fill.G - DimFactorHover), Math.Max(0, fill.B - DimFactorHover))
        End If
        g.Clear(If(Parent Is Nothing, BackColor, Parent.BackColor))
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim r As New Rectangle(0, 0, Width - 1, Height - 1)
        Using path As New GraphicsPath, brush As New SolidBrush(fill), pen As New Pen(BorderColor)
            addCorner(path, r.Left, r.Top, Corners.UpperLeft, 180)
            addCorner(path, r.Right - Corners.UpperRight * 2, r.Top, Corners.UpperRight, 270)
            addCorner(path, r.Right - Corners.LowerRight * 2, r.Bottom - Corners.LowerRight * 2, Corners.LowerRight, 0)
            addCorner(path, r.Left, r.Bottom - Corners.LowerLeft * 2, Corners.LowerLeft, 90)
            path.CloseFigure()
            g.FillPath(brush, path)
            g.DrawPath(pen, path)
        End Using
        TextRenderer.DrawText(g, Text, Font, ClientRectangle, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
    End Sub

    ''' <summary>
    ''' Adds the quarter arc whose bounding square starts at x, y; a zero radius adds the corner
    ''' point itself.
    ''' </summary>
    Private Shared Sub addCorner(path As GraphicsPath, x As Integer, y As Integer, radius As Short, startAngle As Single)
        If radius > 0 Then
            path.AddArc(x, y, radius * 2, radius * 2, startAngle, 90)
        Else
            path.AddLine(x, y, x, y)
        End If
    End Sub

End Class
