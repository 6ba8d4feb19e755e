Imports System.Drawing.Drawing2D

Public Class CircularProgressBar
    Inherits Control
    ''' <summary>
    ''' Kept as Integer even though Progress is exposed as Double, so any fraction is rounded away
    ''' when stored.
    ''' </summary>
    Private _progress As Integer
    Private _maximum As Integer = 100
    Private _lineWidth As Integer = 10
    Private _progressColor As Color = Color.Blue
    Private _backgroundColor As Color = Color.LightGray
    Private _text As String = String.Empty
    Private _textColor As Color = Color.Black
    Private _textFont As Font = New Font("Arial", 10)

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    <ComponentModel.Description("Current progress value")>
    <ComponentModel.Category("Behavior")>
    <ComponentModel.Browsable(True)>
    Public Property Progress As Double
        Get
            Return _progress
        End Get
        Set(ByVal value As Double)
            ' Out-of-range values are clamped rather than rejected: with Maximum 100, setting 150
            ' stores 100 and setting -5 stores 0.
            If (value < 0) Then value = 0
            If (value > _maximum) Then value = _maximum
            If (value < 0 Or value > _maximum) Then
                Throw New ArgumentOutOfRangeException("Progress must be between 0 and Maximum value")
            End If
            ' CInt rounds to the nearest integer with ties to even, so 42.5 stores 42 and 42.6
            ' stores 43.
            _progress = CInt(value)
            ' Invalidate queues a repaint, so OnPaint redraws with the new value.
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    <ComponentModel.Description("Maximum progress value")>
    <ComponentModel.Category("Behavior")>
    <ComponentModel.Browsable(True)>
    Public Property Maximum As Integer
        Get
            Return _maximum
        End Get
        Set(ByVal value As Integer)
            ' Keeping Maximum at 1 or more also keeps the division in OnPaint from dividing by
            ' zero. _progress is not re-clamped here; it is only clamped when Progress is next
            ' set.
            If value < 1 Then Throw New ArgumentOutOfRangeException("Maximum must be greater than 0")
            _maximum = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    <ComponentModel.Description("Width of the progress line")>
    <ComponentModel.Category("Appearance")>
    <ComponentModel.Browsable(True)>
    Public Property LineWidth As Integer
        Get
            Return _lineWidth
        End Get
        Set(ByVal value As Integer)
            ' The width is used both as the pen width and as the inset of the drawing rectangle in
            ' OnPaint.
            If value < 1 Then Throw New ArgumentOutOfRangeException("LineWidth must be greater than 0")
            _lineWidth = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    <ComponentModel.Description("Color of the progress line")>
    <ComponentModel.Category("Appearance")>
    <ComponentModel.Browsable(True)>
    Public Property ProgressColor As Color
        Get
            Return _progressColor
        End Get
        Set(ByVal value As Color)
            _progressColor = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    <ComponentModel.Description("Color of the background circle")>
    <ComponentModel.Category("Appearance")>
    <ComponentModel.Browsable(True)>
    Public Property BackgroundColor As Color
        Get
            Return _backgroundColor
        End Get
        Set(ByVal value As Color)
            _backgroundColor = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    <ComponentModel.Description("Text to be displayed in the center")>
    <ComponentModel.Category("Appearance")>
    <ComponentModel.Browsable(True)>
    Public Property CenterText As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    <ComponentModel.Description("Color of the text")>
    <ComponentModel.Category("Appearance")>
    <ComponentModel.Browsable(True)>
    Public Property TextColor As Color
        Get
            Return _textColor
        End Get
        Set(ByVal value As Color)
            _textColor = value
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)>
    <ComponentModel.Description("Font of the text")>
    <ComponentModel.Category("Appearance")>
    <ComponentModel.Browsable(True)>
    Public Property TextFont As Font
        Get
            Return _textFont
        End Get
        Set(ByVal value As Font)
            _textFont = value
            Invalidate()
        End Set
    End Property

    Public Sub New()
        ' Double buffering avoids flicker, since every property setter triggers a full repaint.
        DoubleBuffered = True
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias

        ' A pen strokes centred on its path, so the circle is inset by half the line width to keep
        ' the stroke inside the control; e.g. a 200x200 control with width 10 gives (5, 5, 189,
        ' 189), and width 7 gives an inset of CInt(3.5) = 4.
        Dim rect As Rectangle = New Rectangle(CInt(_lineWidth / 2), CInt(_lineWidth / 2), Width - _lineWidth - 1, Height - _lineWidth - 1)

        ' Draw background circle
        Using penBackground As Pen = New Pen(_backgroundColor, _lineWidth)
            ' A full 360-degree sweep draws the whole ring as the track under the progress arc.
            g.DrawArc(penBackground, rect, 0, 360)
        End Using

        ' Draw progress
        Dim sweepAngle As Single = CSng(_progress / _maximum * 360)
        Using penProgress As Pen = New Pen(_progressColor, _lineWidth)
            ' The sweep is progress over maximum times 360, e.g. 25 of 100 gives 90 degrees; GDI+
            ' measures angles clockwise from the positive x-axis, so starting at -90 makes the arc
            ' grow clockwise from the top.
            g.DrawArc(penProgress, rect, -90, sweepAngle)
        End Using

        ' Draw text
        Dim textSize As SizeF = g.MeasureString(_text, _textFont)
        ' Centres the text from its measured size, e.g. a 200-wide control and 60-wide text give x
        ' = 70.
        Dim textX As Single = (Width - textSize.Width) / 2
        Dim textY As Single = (Height - textSize.Height) / 2
        Using textBrush As SolidBrush = New SolidBrush(_textColor)
            g.DrawString(_text, _textFont, textBrush, textX, textY)
        End Using
    End Sub

End Class
