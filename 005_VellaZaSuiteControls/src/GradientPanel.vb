Imports System.Drawing.Drawing2D

''' <summary>
''' A panel that paints a three-colour gradient, an image at its left, a title with a body below
''' it, a free text, etched borders, and a button at its right when Button1Text is set.
''' </summary>
Public Class GradientPanel
    Inherits Panel

    ''' <summary>
    ''' Normal spreads the three colours evenly. Contracting keeps the left and right colours over
    ''' the outer quarters and squeezes the middle colour toward the centre.
    ''' </summary>
    Public Enum GradientStyle
        Normal
        Contracting
    End Enum

    ''' <summary>
    ''' Flags, so sides can be combined: Top Or Left is 5, and all four sides together are 15.
    ''' </summary>
    <Flags()> _
    Public Enum BorderFlags
        None = 0
        Top = 1
        Bottom = 2
        Left = 4
        Right = 8
    End Enum

    ''' <summary>
    ''' Raised when the embedded button is clicked. The sender is the panel, not the button.
    ''' </summary>
    Public Event Button1Clicked As EventHandler

    ''' <summary>
    ''' Declared WithEvents so the Handles clause on _button1_Click can connect to its Click event.
    ''' </summary>
    Private WithEvents _button1 As New Button

#Region "Properties"
    ''' <summary>
    ''' Every property setter in this region stores the value and calls Invalidate, so the change
    ''' shows on the next paint. There is no equality check, so setting the same value still
    ''' repaints.
    ''' </summary>
    Private _leftColor As Color = SystemColors.Control
    Public Property LeftColor() As Color
        Get
            Return _leftColor
        End Get
        Set(value As Color)
            _leftColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Used only through the ColorBlend in OnPaint. The brush's own start and end colours are the
    ''' left and right colours.
    ''' </summary>
    Private _middleColor As Color = SystemColors.Control
    Public Property MiddleColor() As Color
        Get
            Return _middleColor
        End Get
        Set(value As Color)
            _middleColor = value
            Invalidate()
        End Set
    End Property

    Private _rightColor As Color = SystemColors.Control
    Public Property RightColor() As Color
        Get
            Return _rightColor
        End Get
        Set(value As Color)
            _rightColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Passed to LinearGradientBrush. The blend positions run along this direction, so with
    ''' Vertical the left colour is at the top.
    ''' </summary>
    Private _gradientDirection As LinearGradientMode = LinearGradientMode.Horizontal
    Public Property GradientDirection() As LinearGradientMode
        Get
            Return _gradientDirection
        End Get
        Set(value As LinearGradientMode)
            _gradientDirection = value
            Invalidate()
        End Set
    End Property

    Private _panelStyle As GradientStyle = GradientStyle.Normal
    Public Property PanelStyle() As GradientStyle
        Get
            Return _panelStyle
        End Get
        Set(value As GradientStyle)
            _panelStyle = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Drawn at its own pixel size and never scaled. The panel never disposes it, so the caller
    ''' keeps ownership.
    ''' </summary>
    Private _image As Image = Nothing
    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(value As Image)
            _image = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Top edge of the image. Its left edge is always 10 pixels in.
    ''' </summary>
    Private _imageOffsetY As Integer = 0
    Public Property ImageOffsetY() As Integer
        Get
            Return _imageOffsetY
        End Get
        Set(value As Integer)
            _imageOffsetY = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Drawn only when non-empty. When drawn, it pushes the body down by one title line.
    ''' </summary>
    Private _title As String = ""
    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(value As String)
            _title = value
            Invalidate()
        End Set
    End Property

    Private _titleFont As Font = New Font("Arial", 9.0!, FontStyle.Bold)
    Public Property TitleFont() As Font
        Get
            Return _titleFont
        End Get
        Set(value As Font)
            _titleFont = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Drawn in the control's inherited Font, not TitleFont.
    ''' </summary>
    Private _body As String = ""
    Public Property Body() As String
        Get
            Return _body
        End Get
        Set(value As String)
            _body = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' One X offset shared by the title and the body, so both start at the same left edge.
    ''' </summary>
    Private _titleBodyOffsetX As Integer = 0
    Public Property TitleBodyOffsetX() As Integer
        Get
            Return _titleBodyOffsetX
        End Get
        Set(value As Integer)
            _titleBodyOffsetX = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Top of the title. The body goes one TitleFont line plus 2 pixels lower: with an offset of 3
    ''' and a 15-pixel line, the body starts at 20.
    ''' </summary>
    Private _titleBodyOffsetY As Integer = 0
    Public Property TitleBodyOffsetY() As Integer
        Get
            Return _titleBodyOffsetY
        End Get
        Set(value As Integer)
            _titleBodyOffsetY = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Laid out over the whole client rectangle using the two alignment properties. It is
    ''' independent of the title and the body.
    ''' </summary>
    Private _textString As String = ""
    Public Property TextString() As String
        Get
            Return _textString
        End Get
        Set(value As String)
            _textString = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' One colour for the title, the body and TextString.
    ''' </summary>
    Private _textColor As Color = Color.Black
    Public Property TextColor() As Color
        Get
            Return _textColor
        End Get
        Set(value As Color)
            _textColor = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Becomes StringFormat.Alignment when drawing TextString. The title and the body ignore it.
    ''' </summary>
    Private _horizontalAlignment As StringAlignment = StringAlignment.Near
    Public Property HorizontalAlignment() As StringAlignment
        Get
            Return _horizontalAlignment
        End Get
        Set(value As StringAlignment)
            _horizontalAlignment = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Becomes StringFormat.LineAlignment, so Far puts TextString at the bottom of the panel.
    ''' </summary>
    Private _verticalAlignment As StringAlignment = StringAlignment.Near
    Public Property VerticalAlignment() As StringAlignment
        Get
            Return _verticalAlignment
        End Get
        Set(value As StringAlignment)
            _verticalAlignment = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Colour of the outer line of each etched border.
    ''' </summary>
    Private _borderHighlight As Color = SystemColors.ControlDark
    Public Property BorderHighlight() As Color
        Get
            Return _borderHighlight
        End Get
        Set(value As Color)
            _borderHighlight = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Colour of the inner line of each etched border.
    ''' </summary>
    Private _borderLowlight As Color = SystemColors.ControlLightLight
    Public Property BorderLowlight() As Color
        Get
            Return _borderLowlight
        End Get
        Set(value As Color)
            _borderLowlight = value
            Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' The property below is declared Shadows. Code that holds the panel typed as Panel therefore
    ''' sets the base BorderStyle, not these flags.
    ''' </summary>
    Private _borderStyle As BorderFlags = BorderFlags.None
    ''' <summary>
    ''' The sides that get an etched border.
    ''' </summary>
    Public Shadows Property BorderStyle() As BorderFlags
        Get
            Return _borderStyle
        End Get
        Set(value As BorderFlags)
            _borderStyle = value
            Invalidate()
        End Set
    End Property

    Public Property DisplayTopBorder() As Boolean
        Get
            ' True only if the Top bit is set, whatever other sides are also set.
            Return (_borderStyle And BorderFlags.Top) = BorderFlags.Top
        End Get
        Set(value As Boolean)
            ' Sets through BorderStyle, so Invalidate runs. Only the Top bit changes.
            If value Then BorderStyle = _borderStyle Or BorderFlags.Top Else BorderStyle = _borderStyle And Not BorderFlags.Top
        End Set
    End Property

    Public Property DisplayBottomBorder() As Boolean
        Get
            Return (_borderStyle And BorderFlags.Bottom) = BorderFlags.Bottom
        End Get
        Set(value As Boolean)
            ' Same as the top case, for the Bottom bit.
            If value Then BorderStyle = _borderStyle Or BorderFlags.Bottom Else BorderStyle = _borderStyle And Not BorderFlags.Bottom
        End Set
    End Property

    ''' <summary>
    ''' The caption of the button at the right; the button shows only while it is set.
    ''' </summary>
    Public Property Button1Text() As String
        Get
            Return _button1.Text
        End Get
        Set(value As String)
            _button1.Text = value
            ' Null or empty text hides the button, and any other text shows it.
            _button1.Visible = Not String.IsNullOrEmpty(value)
            ' Repositions at once, because a caption change does not by itself trigger a layout of
            ' the panel.
            PlaceButton()
        End Set
    End Property
#End Region

    Public Sub New()
        ' UserPaint with AllPaintingInWmPaint leaves all drawing to OnPaint, with no separate
        ' erase step. Double buffering avoids flicker, and ResizeRedraw repaints the whole panel
        ' after a resize, so the gradient is stretched again.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        ' Hidden until Button1Text is given a non-empty value.
        _button1.Visible = False
        _button1.Size = New Size(75, 23)
        ' FlatStyle.System leaves drawing the button to the operating system.
        _button1.FlatStyle = FlatStyle.System
        Controls.Add(_button1)
    End Sub

    Private Sub PlaceButton()
        ' Keeps the button 10 pixels from the right edge and centred vertically, using integer
        ' division. A 400×37 panel puts the 75×23 button at (315, 7).
        _button1.Location = New Point(Width - _button1.Width - 10, (Height - _button1.Height) \ 2)
    End Sub

    Private Sub _button1_Click(sender As Object, e As EventArgs) Handles _button1.Click
        ' Passes on the button's EventArgs with the panel as sender.
        RaiseEvent Button1Clicked(Me, e)
    End Sub

    ''' <summary>
    ''' Runs after a resize and after the form scales its controls, so the button stays at the right.
    ''' </summary>
    Protected Overrides Sub OnLayout(e As LayoutEventArgs)
        ' The base layout runs first so docked children are settled, then the button is placed
        ' against the new width.
        MyBase.OnLayout(e)
        PlaceButton()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        Dim rect As Rectangle = ClientRectangle

        ' LinearGradientBrush cannot be built on a rectangle with zero width or height, which a
        ' panel has when collapsed or minimised. In that case the fill is skipped.
        If rect.Width > 0 AndAlso rect.Height > 0 Then
            ' InterpolationColors below replaces the start and end colours given here.
            Using brush As New LinearGradientBrush(rect, _leftColor, _rightColor, _gradientDirection)
                Dim blend As New ColorBlend
                If _panelStyle = GradientStyle.Contracting Then
                    ' The outer colours hold the edges and the middle colour narrows to the centre.
                    blend.Colors = New Color() {_leftColor, _leftColor, _middleColor, _rightColor, _rightColor}
                    ' On a 400-pixel-wide horizontal panel, the left colour fills x 0 to 100,
                    ' blends to the middle colour at 200, and the right colour fills from 300 to
                    ' 400.
                    blend.Positions = New Single() {0.0!, 0.25!, 0.5!, 0.75!, 1.0!}
                Else
                    blend.Colors = New Color() {_leftColor, _middleColor, _rightColor}
                    ' Even three-stop blend: the middle colour is at exactly half the width or
                    ' height.
                    blend.Positions = New Single() {0.0!, 0.5!, 1.0!}
                End If
                brush.InterpolationColors = blend
                g.FillRectangle(brush, rect)
            End Using
        End If

        If _image IsNot Nothing Then
            ' Drawn at the image's own size, so a large image can spill past the panel and be
            ' clipped.
            g.DrawImage(_image, 10, _imageOffsetY, _image.Width, _image.Height)
        End If

        Using textBrush As New SolidBrush(_textColor)
            ' Single, because GetHeight returns a fractional line height.
            Dim y As Single = _titleBodyOffsetY
            If Not String.IsNullOrEmpty(_title) Then
                g.DrawString(_title, _titleFont, textBrush, _titleBodyOffsetX, y)
                ' A gap of 2 pixels between the title and the body.
                y += _titleFont.GetHeight(g) + 2
            End If
            If Not String.IsNullOrEmpty(_body) Then
                g.DrawString(_body, Font, textBrush, _titleBodyOffsetX, y)
            End If
            If Not String.IsNullOrEmpty(_textString) Then
                ' The StringFormat is disposed after this one draw.
                Using format As New StringFormat
                    format.Alignment = _horizontalAlignment
                    format.LineAlignment = _verticalAlignment
                    ' Drawn over the title, body and image if they overlap, because it comes after
                    ' them.
                    g.DrawString(_textString, Font, textBrush, rect, format)
                End Using
            End If
        End Using

        ' Etched borders: the highlight line outside, the lowlight line inside.
        Using high As New Pen(_borderHighlight), low As New Pen(_borderLowlight)
            ' Last pixel column and row. A 400-pixel width gives r = 399, so lines end on the edge
            ' rather than one pixel past it.
            Dim r As Integer = rect.Width - 1
            Dim b As Integer = rect.Height - 1
            If (_borderStyle And BorderFlags.Top) = BorderFlags.Top Then
                g.DrawLine(high, 0, 0, r, 0)
                ' The lowlight line sits one pixel inside, just under the highlight.
                g.DrawLine(low, 0, 1, r, 1)
            End If
            If (_borderStyle And BorderFlags.Bottom) = BorderFlags.Bottom Then
                ' At the bottom and right, the highlight is one pixel in and the lowlight on the
                ' edge. So each edge reads highlight then lowlight going outward, the reverse of
                ' the top and left.
                g.DrawLine(high, 0, b - 1, r, b - 1)
                g.DrawLine(low, 0, b, r, b)
            End If
            If (_borderStyle And BorderFlags.Left) = BorderFlags.Left Then
                g.DrawLine(high, 0, 0, 0, b)
                g.DrawLine(low, 1, 0, 1, b)
            End If
            If (_borderStyle And BorderFlags.Right) = BorderFlags.Right Then
                g.DrawLine(high, r - 1, 0, r - 1, b)
                g.DrawLine(low, r, 0, r, b)
            End If
        End Using

        ' Called last, so Paint event handlers draw on top of everything the panel has drawn.
        MyBase.OnPaint(e)
    End Sub

End Class
