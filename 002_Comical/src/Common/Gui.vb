Namespace Common

    ''' <summary>
    ''' The main window's display. Worker threads (downloads, update checks) call these members, so
    ''' each one that touches a control first passes itself to the window's thread.
    ''' </summary>
    Friend Module Gui

#Region " Declarations "

        Friend IsFullscreen As Boolean
        ''' <summary>
        ''' True while the window is hidden to the tray.
        ''' </summary>
        Friend IsHidden As Boolean

        Friend SystrayIcon As Icon
        ''' <summary>
        ''' Shown in the tray while new comics wait.
        ''' </summary>
        Friend SystrayIconNew As Icon

        ''' <summary>
        ''' The download panel's Top when shown, and when slid below the window.
        ''' </summary>
        Friend statusBarMaxTopPosition As Integer
        Friend statusBarMaxBottomPosition As Integer

        ''' <summary>
        ''' "Favorite" for American English, else "Favourite"; set by SetupLanguage.
        ''' </summary>
        Friend Word_FavouriteInitialCap As String = "Favourite"

        Private ReadOnly BackgroundColor As Color = SystemColors.Window
        Private ZoomFactor As Double = 1.0

#End Region

#Region " Helpers "

        ''' <summary>
        ''' True when the call came from another thread and has been run on the window's thread
        ''' instead (or the window is gone), so the caller must return.
        ''' </summary>
        Private Function Marshalled(ByVal action As MethodInvoker) As Boolean
            Dim form As Global.Comical.Forms.Main = Forms.Main
            If form Is Nothing OrElse form.IsDisposed Then Return True
            If Not form.InvokeRequired Then Return False

            form.Invoke(action)
            Return True
        End Function

#End Region

#Region " Language "

        Friend Sub SetupLanguage()
            If Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
                Word_FavouriteInitialCap = "Favorite"
            Else
                Word_FavouriteInitialCap = "Favourite"
            End If
        End Sub

        Friend Sub SetLanguage()
            If Marshalled(AddressOf SetLanguage) Then Return

            Forms.Main.ctxComics_ToggleFavourite.Text = "Mark as " & Word_FavouriteInitialCap
        End Sub

        ''' <summary>
        ''' The items stand at the indexes of Enumeration.ComicsCategory, 5 and 7 being separators;
        ''' cboCategory_SelectedIndexChanged matches their texts.
        ''' </summary>
        Friend Sub SetupCategoriesCombobox()
            If Marshalled(AddressOf SetupCategoriesCombobox) Then Return

            With Forms.Main.cboCategory
                .ImageList = Forms.Main.imlImages
                .Items.Clear()
                .Items.Add(New VellaZa.Suite.Controls.ImageComboItem("All Comics"))
                .Items.Add(New VellaZa.Suite.Controls.ImageComboItem("Default Comics"))
                .Items.Add(New VellaZa.Suite.Controls.ImageComboItem("My Comics"))
                .Items.Add(New VellaZa.Suite.Controls.ImageComboItem("My " & Word_FavouriteInitialCap & " Comics", Forms.Main.imlImages.Images.IndexOfKey(Enumeration.ListviewItemImage.Favourite.ToString)))
                .Items.Add(New VellaZa.Suite.Controls.ImageComboItem("Imported Comics", Forms.Main.imlImages.Images.IndexOfKey(Enumeration.ListviewItemImage.Virtual.ToString)))
                .Items.Add(New VellaZa.Suite.Controls.ImageComboItem("", -1, True))
                .Items.Add(New VellaZa.Suite.Controls.ImageComboItem("Editor's Picks"))
                .Items.Add(New VellaZa.Suite.Controls.ImageComboItem("", -1, True))
                .Items.Add(New VellaZa.Suite.Controls.ImageComboItem("Everyone Comics"))
                .Items.Add(New VellaZa.Suite.Controls.ImageComboItem("Teen Comics"))
                .Items.Add(New VellaZa.Suite.Controls.ImageComboItem("Adult Comics"))
            End With
        End Sub

#End Region

#Region " Panels "

        ''' <summary>
        ''' Shows the splash panel over the strip, "||" breaking lines in the body; Hide hides it.
        ''' </summary>
        Friend Sub SplashText(ByVal title As String, ByVal body As String, ByVal splashType As Enumeration.SplashTextType)
            If Marshalled(Sub() SplashText(title, body, splashType)) Then Return

            Dim panel As VellaZa.Suite.Controls.GradientPanel = Forms.Main.graInformation

            If splashType = Enumeration.SplashTextType.Hide Then
                panel.Visible = False
                Return
            End If

            Select Case splashType
                Case Enumeration.SplashTextType.Success
                    panel.LeftColor = Color.Honeydew
                    panel.RightColor = Color.PaleGreen
                Case Enumeration.SplashTextType.Fatal
                    panel.LeftColor = Color.MistyRose
                    panel.RightColor = Color.LightCoral
                Case Else
                    panel.LeftColor = Color.AliceBlue
                    panel.RightColor = Color.LightSteelBlue
            End Select
            panel.MiddleColor = panel.LeftColor

            Forms.Main.labHeader.Text = If(title, "")
            Forms.Main.labBody.Text = If(body, "").Replace("||", Environment.NewLine)
            panel.Visible = True
            panel.BringToFront()
        End Sub

        ''' <summary>
        ''' Slides the download panel up into view or back below the window; text, when given,
        ''' replaces its label.
        ''' </summary>
        Friend Sub SetProgressDisplayPanel(ByVal visible As Boolean, Optional ByVal text As String = Nothing)
            If Marshalled(Sub() SetProgressDisplayPanel(visible, text)) Then Return

            With Forms.Main
                If text IsNot Nothing Then .labDownload.Text = text

                If visible Then
                    .graDownload.Top = statusBarMaxTopPosition
                    .graDownload.Visible = True
                    .graDownload.BringToFront()
                Else
                    .graDownload.Visible = False
                    .graDownload.Top = statusBarMaxBottomPosition
                End If
            End With
        End Sub

        Friend Sub SetWelcomeColours()
            If Marshalled(AddressOf SetWelcomeColours) Then Return

            With Forms.Main.panelWelcome
                If IsFullscreen Then
                    .LeftColor = Color.Black
                    .MiddleColor = Color.Black
                    .RightColor = Color.DimGray
                    .ForeColor = Color.White
                Else
                    .LeftColor = Color.White
                    .MiddleColor = Color.White
                    .RightColor = Color.LightSteelBlue
                    .ForeColor = Color.Black
                End If
                .Invalidate()
            End With
        End Sub

        ''' <summary>
        ''' The strip's background outside full screen (full screen sets its own black).
        ''' </summary>
        Friend Sub UpdateBackgroundColor()
            If Marshalled(AddressOf UpdateBackgroundColor) Then Return

            Forms.Main.picComic.BackColor = BackgroundColor
            Forms.Main.panelContainer.BackColor = BackgroundColor
        End Sub

#End Region

#Region " Comic image "

        ''' <summary>
        ''' Shows the strip of the item at its own size; Nothing (or no image) shows the welcome
        ''' panel instead.
        ''' </summary>
        Friend Sub SetComicImage(ByVal comicItem As VellaZa.Libraries.Comic.Definition.ComicItem)
            If Marshalled(Sub() SetComicImage(comicItem)) Then Return

            Dim hasImage As Boolean = comicItem IsNot Nothing AndAlso comicItem.Image IsNot Nothing
            ZoomFactor = 1.0

            With Forms.Main
                If hasImage Then
                    .picComic.SizeMode = PictureBoxSizeMode.StretchImage
                    ' Mono paints nothing of a 24-bit image (JPEG strips); a 32-bit copy paints.
                    .picComic.Image = If(comicItem.Image.PixelFormat = System.Drawing.Imaging.PixelFormat.Format24bppRgb, New Bitmap(comicItem.Image), comicItem.Image)
                    .picComic.Visible = True
                    .panelWelcome.Visible = False
                    .picComic.BringToFront()
                    SetImagePosition()
                Else
                    .picComic.Image = Nothing
                    .picComic.Visible = False
                    .panelWelcome.Visible = True
                    .panelWelcome.BringToFront()
                End If

                .mnuFile_SaveComicImage.Enabled = hasImage
                .mnuEdit_CopyComicToClipboard.Enabled = hasImage
                .mnuEdit_ClearComicImage.Enabled = hasImage
                .mnuEdit_Rotation.Enabled = hasImage
                .mnuEdit_Zoom.Enabled = hasImage
            End With
        End Sub

        ''' <summary>
        ''' The alt text line under the strip: its label asks to be hovered and keeps the text in
        ''' its Tag; Nothing or "" hides it.
        ''' </summary>
        Friend Sub DisplayComicAltText(ByVal text As String)
            If Marshalled(Sub() DisplayComicAltText(text)) Then Return

            Dim hasText As Boolean = text IsNot Nothing AndAlso text.Length > 0

            With Forms.Main
                .labAltText.Tag = If(hasText, text, Nothing)
                .labAltText.Text = "Hover here for the Alt text to this comic"
                .graAltText.Visible = hasText
                .ctxComicImage_ViewAltText.Enabled = hasText
                .ToolTip.SetToolTip(.picComic, If(hasText AndAlso Settings.Main.ShowAltTextOnImageHover, text, Nothing))
            End With
        End Sub

        ''' <summary>
        ''' Sizes the strip by the zoom and places it in its container: centred or top-left per
        ''' ComicImagePosition while it is smaller, else at the top-left to be scrolled.
        ''' </summary>
        Friend Sub SetImagePosition()
            If Marshalled(AddressOf SetImagePosition) Then Return

            Dim picture As PictureBox = Forms.Main.picComic
            Dim container As Panel = Forms.Main.panelContainer
            If picture.Image Is Nothing Then Return

            picture.Size = New Size(CInt(picture.Image.Width * ZoomFactor), CInt(picture.Image.Height * ZoomFactor))

            Dim x As Integer = 0
            Dim y As Integer = 0
            If Settings.Main.ComicImagePosition = Enumeration.ImagePosition.MiddleCentre Then
                x = Math.Max(0, (container.ClientSize.Width - picture.Width) \ 2)
                y = Math.Max(0, (container.ClientSize.Height - picture.Height) \ 2)
            End If

            ' Locations inside a scrolled panel are relative to what is shown.
            picture.Location = New Point(x + container.AutoScrollPosition.X, y + container.AutoScrollPosition.Y)
        End Sub

        Friend Sub RotateFlipImage(ByVal image As Image, ByVal rotateFlip As RotateFlipType)
            If image Is Nothing Then Return
            If Marshalled(Sub() RotateFlipImage(image, rotateFlip)) Then Return

            ' libgdiplus ignores a plain flip of an image already drawn; a clone flips.
            image = DirectCast(image.Clone(), Image)
            image.RotateFlip(rotateFlip)
            Forms.Main.picComic.Image = image
            SetImagePosition()
            Forms.Main.picComic.Invalidate()
        End Sub

        ''' <summary>
        ''' Each step is a quarter larger or smaller, from a tenth to eight times the strip's size.
        ''' </summary>
        Friend Sub ZoomImage(ByVal zoomDirection As Enumeration.Direction)
            If Marshalled(Sub() ZoomImage(zoomDirection)) Then Return
            If Forms.Main.picComic.Image Is Nothing Then Return

            If zoomDirection = Enumeration.Direction.In Then
                ZoomFactor = Math.Min(8.0, ZoomFactor * 1.25)
            Else
                ZoomFactor = Math.Max(0.1, ZoomFactor / 1.25)
            End If

            SetImagePosition()
        End Sub

#End Region

#Region " Comics list "

        ''' <summary>
        ''' The icon of a list item from its comic's state: virtual, favourite, new, or new and
        ''' downloaded. refresh repaints the list at once.
        ''' </summary>
        Friend Sub SetListviewItemImage(ByVal item As ListViewItem, ByVal refresh As Boolean)
            If item Is Nothing Then Return
            If Marshalled(Sub() SetListviewItemImage(item, refresh)) Then Return

            item.ImageKey = GetListviewItemImage(item.Tag).ToString
            If refresh AndAlso item.ListView IsNot Nothing Then item.ListView.Refresh()
        End Sub

        Friend Function GetListviewItemImage(ByVal tag As Object) As Enumeration.ListviewItemImage
            If TypeOf tag Is Types.VirtualComic Then Return Enumeration.ListviewItemImage.Virtual

            Dim comic As VellaZa.Libraries.Comic.Definition = TryCast(tag, VellaZa.Libraries.Comic.Definition)
            If comic Is Nothing Then Return Enumeration.ListviewItemImage.Blank

            If comic.IsFavourite Then
                If comic.IsDownloadedNew Then Return Enumeration.ListviewItemImage.FavouriteUpdatedDownloaded
                If comic.IsNew Then Return Enumeration.ListviewItemImage.FavouriteUpdated
                Return Enumeration.ListviewItemImage.Favourite
            End If

            If comic.IsDownloadedNew Then Return Enumeration.ListviewItemImage.UpdatedDownloaded
            If comic.IsNew Then Return Enumeration.ListviewItemImage.Updated
            Return Enumeration.ListviewItemImage.Blank
        End Function

        ''' <summary>
        ''' The definition of the first selected comic, or Nothing for none or a virtual comic.
        ''' </summary>
        Friend Function GetSelectedComic() As VellaZa.Libraries.Comic.Definition
            Dim selected As VellaZa.Libraries.Comic.Definition = Nothing
            If Marshalled(Sub() selected = GetSelectedComic()) Then Return selected

            If Forms.Main.lvwComics.SelectedItems.Count = 0 Then Return Nothing
            Return TryCast(Forms.Main.lvwComics.SelectedItems(0).Tag, VellaZa.Libraries.Comic.Definition)
        End Function

#End Region

#Region " Tray "

        ''' <summary>
        ''' Shows the tray icon (per ShowTrayIcon), plain or new-comics. With animate the icon goes
        ''' on blinking: tmrComicUpdatesAvailable, which stops itself on each tick, is started again
        ''' and its tick calls back with the other icon; a call without it stops the blinking.
        ''' </summary>
        Friend Sub DisplaySystrayIcon(ByVal icon As Enumeration.SystrayIcon, ByVal animate As Boolean)
            If Marshalled(Sub() DisplaySystrayIcon(icon, animate)) Then Return

            Dim tray As NotifyIcon = Forms.Main.Systray
            If tray Is Nothing Then Return

            tray.Icon = If(icon = Enumeration.SystrayIcon.ComicalNew, SystrayIconNew, SystrayIcon)
            tray.Visible = Settings.Main.ShowTrayIcon
            Forms.Main.tmrComicUpdatesAvailable.Enabled = animate
        End Sub

#End Region

    End Module

End Namespace
