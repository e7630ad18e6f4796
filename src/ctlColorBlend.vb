' Paints a horizontal gradient across the control from a list of color stops. addPoint, rePoint
' and reset change the stops and invalidate the control. Each OnPaint then builds a ColorBlend
' from the stops. When the list is empty, it first adds two red stops at 0 and 1.
Imports System.Drawing.Drawing2D

Public Class ctlColorBlend
    Inherits Control

    Private _cbMode As ColorBlendInterpolationMode
    Private _points As New List(Of cblPointer)

    Public Sub New()
    End Sub

    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.Category("Appearance"), _
    System.ComponentModel.Description("The CbMode of the ColorBlend object.")> _
    Public WriteOnly Property cbMode() As ColorBlendInterpolationMode
        Set(ByVal value As ColorBlendInterpolationMode)
            _cbMode = value
            Me.Invalidate()
        End Set
    End Property

    Public Sub addPoint(pt As Single, Color As Color, IsCurr As Boolean)
        Me._points.Add(New cblPointer(pt, Color, IsCurr))
        Me.Invalidate()
    End Sub
    Public Sub rePoint(pt As Single, Color As Color)
        For Each i In _points
            ' Every stop flagged as current is given the same position and color, including both
            ' default stops that OnPaint adds.
            If i.pIsCurr Then
                i.pPos = pt
                i.pColor = Color
            End If
        Next
        Me.Invalidate()
    End Sub

    Public Sub reset()
        Me._points.Clear()
        Me.Invalidate()
    End Sub


    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g As Graphics = e.Graphics

        'if no points.... 
        If _points.Count = 0 Then
            ' Adds a plain red blend from 0 to 1 to the list itself, so the default stays after
            ' the first paint.
            addPoint(0, Color.FromArgb(255, 0, 0), True)
            addPoint(1, Color.FromArgb(255, 0, 0), True)
        End If

        ' The brush spans the control's width from left to right, and the InterpolationColors set
        ' below take the place of its two end colors.
        Dim cBrush As New LinearGradientBrush(New Point(0, 0), New Point(Me.Width - 1, 0), Color.Red, Color.Red)
        Dim cb As New ColorBlend()
        ' Positions and colors are copied in list order; GDI+ needs the first position to be 0 and
        ' the last to be 1, so stops must be added in ascending order.
        Dim pos(_points.Count - 1) As Single
        Dim col(_points.Count - 1) As Color

        For i = 0 To _points.Count - 1
            pos(i) = _points(i).pPos
            col(i) = _points(i).pColor
        Next

        cb.Positions = pos
        cb.Colors = col
        cBrush.InterpolationColors = cb

        ' Only the clipped area is filled, but the brush coordinates keep the gradient aligned to
        ' the whole control.
        g.FillRectangle(cBrush, e.ClipRectangle)
        cBrush.Dispose()

        g.DrawRectangle(Pens.Black, 0, 0, Me.Width - 1, Me.Height - 1)

        MyBase.OnPaint(e)
    End Sub


End Class
