''' <summary>
''' A drop-down list that draws each ImageComboItem with its image from ImageList and its text,
''' and a separator item as a line.
''' </summary>
Public Class ImageComboBox
    Inherits ComboBox

#Region "Properties"
    ''' <summary>
    ''' Setting a list raises ItemHeight to at least the image height and never lowers it. Clearing
    ''' the list leaves ItemHeight as it is.
    ''' </summary>
    Private _imageList As ImageList = Nothing
    Public Property ImageList() As ImageList
        Get
            Return _imageList
        End Get
        Set(value As ImageList)
            _imageList = value
            If value IsNot Nothing Then ItemHeight = Math.Max(ItemHeight, value.ImageSize.Height)
            Invalidate()
        End Set
    End Property
#End Region

    Public Sub New()
        ' OwnerDrawFixed makes the box call OnDrawItem for every row at one fixed height.
        ' DropDownList makes the box select-only, so there is no editable text.
        DrawMode = DrawMode.OwnerDrawFixed
        DropDownStyle = ComboBoxStyle.DropDownList
    End Sub

    Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        ' An index of -1 is drawn when nothing is selected. Only the background is painted then.
        If e.Index < 0 OrElse e.Index >= Items.Count Then
            e.DrawBackground()
            Return
        End If

        ' Entries that are not ImageComboItem are still drawn, as text with no image.
        Dim item As ImageComboItem = TryCast(Items(e.Index), ImageComboItem)

        ' A separator row never gets the selection highlight, even when it is the selected item.
        If item IsNot Nothing AndAlso item.IsSeperator Then
            ' A separator is never shown as selected: a plain background and an etched line.
            Using back As New SolidBrush(BackColor)
                e.Graphics.FillRectangle(back, e.Bounds)
            End Using
            ' Vertical middle of the row. The dark line goes there, with the light line one pixel
            ' below.
            Dim y As Integer = e.Bounds.Top + e.Bounds.Height \ 2
            e.Graphics.DrawLine(SystemPens.ControlDark, e.Bounds.Left + 2, y, e.Bounds.Right - 2, y)
            e.Graphics.DrawLine(SystemPens.ControlLightLight, e.Bounds.Left + 2, y + 1, e.Bounds.Right - 2, y + 1)
            Return
        End If

        e.DrawBackground()

        Dim x As Integer = e.Bounds.Left + 2
        ' An image index that is negative, or past the list's Images, draws no image, and the text
        ' then starts 2 pixels in.
        If item IsNot Nothing AndAlso _imageList IsNot Nothing AndAlso item.ImageIndex >= 0 AndAlso item.ImageIndex < _imageList.Images.Count Then
            Dim img As Image = _imageList.Images(item.ImageIndex)
            e.Graphics.DrawImage(img, x, e.Bounds.Top + (e.Bounds.Height - img.Height) \ 2, img.Width, img.Height)
            ' The text starts 4 pixels after the image.
            x += img.Width + 4
        End If

        ' Clamped at 0 so a very narrow row cannot produce a negative width.
        Dim textBounds As New Rectangle(x, e.Bounds.Top, Math.Max(0, e.Bounds.Right - x), e.Bounds.Height)
        ' GetItemText falls back on ToString, which gives the item's Text for ImageComboItem.
        TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), e.Font, textBounds, e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
        e.DrawFocusRectangle()
    End Sub

End Class
