Namespace Controls

    ''' <summary>
    ''' Paints an etched line across the control, horizontally or vertically, with an optional
    ''' caption on it.
    ''' </summary>
    Public Class Seperator
        Inherits Control

        ''' <summary>
        ''' Draws a separator line through the middle of the control, made of a dark one-pixel line
        ''' with a light one just below or to its right. In horizontal mode, a TextString is drawn
        ''' at the left and the line starts after it. In vertical mode, the caption is never drawn.
        ''' Setting either property invalidates the control, so the next paint shows the change.
        ''' </summary>
        Public Enum ENum_Alignment
            Horizontal
            Vertical
        End Enum

#Region "Properties"
        Private _alignment As ENum_Alignment = ENum_Alignment.Horizontal
        Public Property Alignment() As ENum_Alignment
            Get
                Return _alignment
            End Get
            Set(value As ENum_Alignment)
                _alignment = value
                Invalidate()
            End Set
        End Property

        Private _textString As String = Nothing
        Public Property TextString() As String
            Get
                Return _textString
            End Get
            Set(value As String)
                _textString = value
                Invalidate()
            End Set
        End Property
#End Region

        Public Sub New()
            ' All drawing happens in OnPaint, with double buffering. ResizeRedraw is needed
            ' because the line's position comes from Width and Height.
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)

            Dim captionWidth As Integer = 0
            If Not String.IsNullOrEmpty(_textString) Then
                ' The extra 4 pixels leave a gap between caption and line. For example, a caption
                ' 40 pixels wide makes the line start at x = 44.
                captionWidth = TextRenderer.MeasureText(e.Graphics, _textString, Font).Width + 4
            End If

            If _alignment = ENum_Alignment.Horizontal Then
                Dim y As Integer = Height \ 2
                e.Graphics.DrawLine(SystemPens.ControlDark, captionWidth, y, Width, y)
                e.Graphics.DrawLine(SystemPens.ControlLightLight, captionWidth, y + 1, Width, y + 1)
                ' The caption is centred on the line. With Height 20 and Font.Height 13, y is 10
                ' and the text top is 10 - 6 = 4.
                If captionWidth > 0 Then TextRenderer.DrawText(e.Graphics, _textString, Font, New Point(0, y - Font.Height \ 2), ForeColor)
            Else
                Dim x As Integer = Width \ 2
                e.Graphics.DrawLine(SystemPens.ControlDark, x, 0, x, Height)
                e.Graphics.DrawLine(SystemPens.ControlLightLight, x + 1, 0, x + 1, Height)
            End If
        End Sub

    End Class

End Namespace
