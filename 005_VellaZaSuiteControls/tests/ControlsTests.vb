Imports VellaZa.Suite.Controls

''' <summary>
''' The controls as ComicaEditor's and Comical's windows set them, shown on a form under Xvfb.
''' </summary>
Public Class ControlsTests

    ''' <summary>
    ''' Show followed by DoEvents creates the window handles and processes pending layout and paint
    ''' messages before the assertions. Disposing the returned form also disposes the control.
    ''' </summary>
    Private Shared Function ShowOnForm(control As Control) As Form
        Dim host As New Form With {.ClientSize = New Size(400, 120)}
        host.Controls.Add(control)
        host.Show()
        Application.DoEvents()
        Return host
    End Function

    Private Shared Function ButtonOf(panel As GradientPanel) As Button
        ' Single throws unless the panel has exactly one Button child. The check therefore also
        ' proves the constructor added the button.
        Return panel.Controls.OfType(Of Button)().Single()
    End Function

    <Fact>
    Public Sub Button1RaisesButton1ClickedAndHidesWithoutText()
        ' As ComicaEditor's bottom panel: a Close button docked at the bottom.
        Dim graBottom As New GradientPanel With {.Dock = DockStyle.Bottom, .Size = New Size(400, 37), .Button1Text = "Close"}
        ' Counted by the handler, so the test sees each raise of Button1Clicked.
        Dim clicks As Integer = 0
        AddHandler graBottom.Button1Clicked, Sub(sender, e) clicks += 1

        Using host As Form = ShowOnForm(graBottom)
            Dim button As Button = ButtonOf(graBottom)
            Assert.True(button.Visible)
            Assert.Equal("Close", button.Text)
            ' Docked at the bottom, the 400×37 panel places the 75×23 button at (315, 7). That
            ' lies wholly inside the panel.
            Assert.True(graBottom.ClientRectangle.Contains(button.Bounds))

            ' PerformClick raises the button's Click, which the panel passes on as Button1Clicked.
            button.PerformClick()
            Assert.Equal(1, clicks)

            graBottom.Button1Text = ""
            Assert.False(button.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub PanelWithoutButton1TextShowsNoButton()
        Dim graHeader As New GradientPanel With {.Size = New Size(400, 21)}
        Using host As Form = ShowOnForm(graHeader)
            ' The button is always there as a child, but stays hidden when Button1Text was never
            ' set.
            Assert.False(ButtonOf(graHeader).Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TitleIsDrawn()
        ' As ComicaEditor's header: a light gradient, black title at 5,3 in bold Arial 9.
        Dim graHeader As New GradientPanel With {
            .Size = New Size(400, 21), .LeftColor = Color.White, .MiddleColor = Color.White, .RightColor = Color.White,
            .TextColor = Color.Black, .TitleBodyOffsetX = 5, .TitleBodyOffsetY = 3,
            .TitleFont = New Font("Arial", 9.0!, FontStyle.Bold)}

        Using host As Form = ShowOnForm(graHeader)
            ' With all three colours white, no title and no borders, every pixel is light, so the
            ' count starts at 0.
            Assert.Equal(0, DarkPixels(graHeader))
            graHeader.Title = "Please select a definition or add a new one"
            Assert.True(DarkPixels(graHeader) > 50)
        End Using
    End Sub

    Private Shared Function DarkPixels(control As Control) As Integer
        ' DrawToBitmap renders the control off screen. A pixel counts as dark when its brightness
        ' is below 0.3, and black text has brightness 0.
        Using bmp As New Bitmap(control.Width, control.Height)
            control.DrawToBitmap(bmp, New Rectangle(0, 0, control.Width, control.Height))
            Dim count As Integer = 0
            For x = 0 To bmp.Width - 1
                For y = 0 To bmp.Height - 1
                    If bmp.GetPixel(x, y).GetBrightness() < 0.3 Then count += 1
                Next
            Next
            Return count
        End Using
    End Function

    <Fact>
    Public Sub SeperatorItemIsDrawnAsALine()
        ' As Comical's category box: texts and a separator between them.
        Dim cboCategory As New ImageComboBox With {.Width = 200, .BackColor = Color.White}
        ' Image index 0 with no ImageList set, so this row draws as text only.
        cboCategory.Items.Add(New ImageComboItem("All Comics", 0))
        cboCategory.Items.Add(New ImageComboItem("", -1, True))

        Using host As Form = ShowOnForm(cboCategory)
            ' Selecting the separator makes the closed box draw it as the shown item.
            cboCategory.SelectedIndex = 1
            ' Refresh and DoEvents make the box paint now, before the screen is read.
            cboCategory.Refresh()
            Application.DoEvents()
            ' The box as the screen shows it: an etched line, dark over light, across its middle.
            Using bmp As New Bitmap(cboCategory.Width, cboCategory.Height)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.CopyFromScreen(cboCategory.PointToScreen(Point.Empty), Point.Empty, bmp.Size)
                End Using
                ' A row matches only if pixels x 10 to 109 all have exactly the colour given. This
                ' needs the box to be at least 110 pixels wide, and it is 200.
                Dim rowIs = Function(y As Integer, c As Color) Enumerable.Range(10, 100).All(Function(x) bmp.GetPixel(x, y).ToArgb() = c.ToArgb())
                ' Rows 3 to Height-4 are searched. The top and bottom 3 rows, where the box frame
                ' is, are left out, and y+1 stays inside the bitmap.
                Dim lines = Enumerable.Range(3, bmp.Height - 6).Where(
                    Function(y) rowIs(y, SystemColors.ControlDark) AndAlso rowIs(y + 1, SystemColors.ControlLightLight))
                Assert.NotEmpty(lines)
            End Using
        End Using
    End Sub

End Class
