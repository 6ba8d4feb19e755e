' A flat Button subclass that paints itself as a rounded rectangle with configurable corner size,
' inset, border and text offset, and shows a hover colour while the mouse is over it. Every
' appearance property repaints on change except HoverBackColor, which takes effect at the next
' mouse entry. OnMouseEnter remembers the current BackColor and OnMouseLeave restores it. OnPaint
' clears to the parent's colour, fills and strokes the path from GetRoundedRectanglePath, then
' draws the text centred and shifted by the offsets.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Public Class HDButton
    Inherits Button

    Private _cornerRadius As Integer = 20
    Private _borderPadding As Integer = 5
    Private _borderSize As Integer = 1
    Private _borderColor As Color = Color.Black
    Private _textOffsetX As Integer = 0
    Private _textOffsetY As Integer = 10
    Private _hoverBackColor As Color = Color.Salmon ' 默认悬停时的颜色
    ''' <summary>
    ''' Taken from the inherited BackColor at construction and overwritten on each mouse entry;
    ''' OnMouseLeave restores this value.
    ''' </summary>
    Private _originalBackColor As Color = BackColor ' 原始的背景色

    <Category("Appearance")>
    Public Property CornerRadius As Integer
        Get
            Return _cornerRadius
        End Get
        Set(ByVal value As Integer)
            _cornerRadius = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    Public Property BorderPadding As Integer
        Get
            Return _borderPadding
        End Get
        Set(ByVal value As Integer)
            _borderPadding = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    Public Property BorderSize As Integer
        Get
            Return _borderSize
        End Get
        Set(ByVal value As Integer)
            _borderSize = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    Public Property BorderColor As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal value As Color)
            _borderColor = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    Public Property TextOffsetX As Integer
        Get
            Return _textOffsetX
        End Get
        Set(ByVal value As Integer)
            _textOffsetX = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    Public Property TextOffsetY As Integer
        Get
            Return _textOffsetY
        End Get
        Set(ByVal value As Integer)
            _textOffsetY = value
            Invalidate()
        End Set
    End Property

    <Category("Appearance")>
    Public Property HoverBackColor As Color
        Get
            Return _hoverBackColor
        End Get
        Set(ByVal value As Color)
            _hoverBackColor = value
        End Set
    End Property

    Public Sub New()
        MyBase.New()

        FlatStyle = FlatStyle.Flat
        ' The built-in border and hover/press colours are neutralised so only OnPaint and the
        ' hover swap shape the look.
        FlatAppearance.BorderSize = 0
        FlatAppearance.MouseDownBackColor = Color.Transparent
        FlatAppearance.MouseOverBackColor = Color.Transparent
        BackColor = Color.Transparent
    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        ' Must run before the hover colour is applied; in the other order the hover colour itself
        ' would be stored and remain after the mouse leaves.
        _originalBackColor = BackColor
        BackColor = _hoverBackColor
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        BackColor = _originalBackColor
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        ' 绘制背景
        pevent.Graphics.Clear(Parent.BackColor)

        ' The shape is inset by BorderPadding on every side; a 100×40 button with padding 5 gives
        ' a 90×30 rectangle at (5,5).
        Dim borderRect As Rectangle = New Rectangle(_borderPadding, _borderPadding, Width - 2 * _borderPadding, Height - 2 * _borderPadding)

        ' 绘制圆角矩形路径
        Dim roundedRectPath As GraphicsPath = GetRoundedRectanglePath(borderRect, _cornerRadius)

        ' 使用纯色填充圆角矩形内部
        Using brush As SolidBrush = New SolidBrush(BackColor)
            pevent.Graphics.FillPath(brush, roundedRectPath)
        End Using

        Using pen As Pen = New Pen(_borderColor, _borderSize)
            pevent.Graphics.DrawPath(pen, roundedRectPath)
        End Using

        ' 测量文字宽度和高度
        Dim textSize As SizeF = pevent.Graphics.MeasureString(Text, Font)

        ' 计算文字居中绘制的坐标
        Dim textX As Single = ((Width - textSize.Width) / 2) + _textOffsetX
        ' Centred on the whole control rather than the inset rectangle, then shifted by the
        ' offsets plus a fixed 3 pixels down; with the default TextOffsetY of 10 the text sits 13
        ' pixels below centre.
        Dim textY As Single = ((Height - textSize.Height) / 2) + _textOffsetY + 3

        Dim textRect As RectangleF = New RectangleF(textX, textY, textSize.Width, textSize.Height)

        Using textBrush As SolidBrush = New SolidBrush(ForeColor)
            pevent.Graphics.DrawString(Text, Font, textBrush, textRect)
        End Using

        ' 释放资源
        roundedRectPath.Dispose()
    End Sub

    Private Function GetRoundedRectanglePath(rect As Rectangle, radius As Integer) As GraphicsPath
        Dim path As GraphicsPath = New GraphicsPath()
        ' CornerRadius is used directly as the width of each arc's bounding square, so a value of
        ' 20 gives corners curving over 10 pixels.
        Dim diameter As Integer = radius * 1

        path.StartFigure()
        ' Arcs run clockwise from top-left through top-right and bottom-right to bottom-left;
        ' AddArc joins each arc to the previous one with a straight edge and CloseFigure adds the
        ' final left edge.
        path.AddArc(rect.Left, rect.Top, diameter, diameter, 180, 90)
        path.AddArc(rect.Right - diameter, rect.Top, diameter, diameter, 270, 90)
        path.AddArc(rect.Right - diameter, rect.Bottom - diameter, diameter, diameter, 0, 90)
        path.AddArc(rect.Left, rect.Bottom - diameter, diameter, diameter, 90, 90)
        path.CloseFigure()

        Return path
    End Function
End Class
