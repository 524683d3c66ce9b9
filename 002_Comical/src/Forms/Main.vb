' Declares the main window of the program as a Windows Forms form: its menus, context menus, comic
' list, welcome and alt-text panels, download progress bar, timers and tray icon are held as
' WithEvents fields, alongside a few private fields for window, menu, mouse and selection state.
' The WithEvents control fields have no initializers, so they hold Nothing until assigned, and the
' constructor calls InitializeComponent before anything else. The two private timers are instead
' created by their own field initializers, which run before the constructor body. Dispose releases
' the component container and then always hands off to the base form.
Imports VellaZa.Suite.Controls

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class Main
    Inherits System.Windows.Forms.Form

#Region "Declarations"

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are declared WithEvents, any handler that uses Handles on one of them
    ''' is bound to whatever instance the field currently holds, and is moved over automatically if
    ''' the field is assigned a new instance.
    ''' </summary>
    Friend WithEvents tmrStartupUpdateChecks As Timer
    Friend WithEvents mnuHelp_Donate As ToolStripMenuItem
    Friend WithEvents labWelcome_Title As Label
    Friend WithEvents labWelcome_Body As Label
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents mnuHelp_OnTheWeb_AuthorTwitter As ToolStripMenuItem
    Friend WithEvents graAltText As GradientPanel
    Friend WithEvents labAltText As Label
    Friend WithEvents ctxComics_Advanced_CopyForumDefinitionToClipboard As ToolStripMenuItem
    Friend WithEvents labDonate As Label
    Friend WithEvents picDonate As PictureBox
    Friend WithEvents picWelcome2 As PictureBox
    Friend WithEvents picWelcome1 As PictureBox
    Friend WithEvents picWelcome3 As PictureBox
    Friend WithEvents mnuEdit_Seperator As ToolStripSeparator
    Friend WithEvents mnuEdit_ClearComicImage As ToolStripMenuItem
    Friend WithEvents mnuTools_Seperator2 As ToolStripSeparator
    Friend WithEvents mnuMinimiseToSystay As ToolStripMenuItem
    Friend WithEvents picWelcome4 As PictureBox
    Friend WithEvents ctxComics_Advanced_Seperator1 As ToolStripSeparator
    Friend WithEvents ctxComics_Advanced_RemoveArchive As ToolStripMenuItem
    Friend WithEvents mnuTools_DisplayLog As ToolStripMenuItem
    Friend WithEvents panelWelcome As GradientPanel
    Friend WithEvents picWatermark As PictureBox
    Friend WithEvents cboCategory As ImageComboBox
    Friend WithEvents ToolTip As ToolTip
    Friend WithEvents ctxComicImage As ContextMenuStrip
    Friend WithEvents ctxComicImage_ViewWebPage As ToolStripMenuItem
    Friend WithEvents ctxComicImage_ViewAltText As ToolStripMenuItem
    Friend WithEvents ctxComicImage_ViewPublisher As ToolStripMenuItem
    Friend WithEvents ctxComicImage_Seperator As ToolStripSeparator
    Friend WithEvents labWelcome_Legend_CheckingForUpdate As Label
    Friend WithEvents picWelcome_CheckingForUpdate As PictureBox
    Friend WithEvents labWelcome_Legend_NewComic As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents labWelcome_Legend_Downloading As Label
    Friend WithEvents picWelcome_Downloading As PictureBox
    Friend WithEvents labWelcome_Legend_Error As Label
    Friend WithEvents picWelcome_UpdateError As PictureBox
    Friend WithEvents ctxComics_ViewWebsite As ToolStripMenuItem
    Friend WithEvents ctxSystray_CheckForComicUpdates As ToolStripMenuItem
    Friend WithEvents mnuComics As ToolStripMenuItem
    Friend WithEvents mnuComics_NewsChangelog As ToolStripMenuItem
    Friend WithEvents mnuComics_CheckForUpdates As ToolStripMenuItem
    Friend WithEvents mnuComics_ForceStopUpdateCheck As ToolStripMenuItem
    Friend WithEvents mnuComics_Seperator2 As ToolStripSeparator
    Friend WithEvents mnuComics_Definitions As ToolStripMenuItem
    Friend WithEvents mnuComics_Definitions_EditUser As ToolStripMenuItem
    Friend WithEvents mnuComics_Definitions_EditDefault As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As ToolStripSeparator
    Friend WithEvents mnuComics_Definitions_Reload As ToolStripMenuItem
    Friend WithEvents mnuComics_Seperator3 As ToolStripSeparator
    Friend WithEvents ctxComics_Advanced_MarkAsRead As ToolStripMenuItem
    ''' <summary>
    ''' This type is spelled out in full so that the name binds to the VellaZa.Suite.Controls list
    ''' view rather than any other ListView type in scope.
    ''' </summary>
    Friend WithEvents lvwComics As VellaZa.Suite.Controls.ListView
    Friend WithEvents ctxAltText As ContextMenuStrip
    Friend WithEvents ctxAltText_CopyToClipboard As ToolStripMenuItem
    Friend WithEvents ctxComics_Report As ToolStripMenuItem
    Friend WithEvents ctxComics_Report_NotWorking As ToolStripMenuItem
    Friend WithEvents ctxComics_Report_Ended As ToolStripMenuItem
    Friend WithEvents ctxComics_Advanced_MarkAsUnread As ToolStripMenuItem
    Friend WithEvents ctxComics_Advanced_Seperator2 As ToolStripSeparator
    Friend WithEvents ctxComics_RemoveSeperator3 As ToolStripSeparator
    Friend WithEvents mnuEdit_Rotation As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents mnuEdit_Rotation_Clockwise As ToolStripMenuItem
    Friend WithEvents mnuEdit_Rotation_AntiClockwise As ToolStripMenuItem
    Friend WithEvents mnuGoWebsitePrevious As ToolStripMenuItem
    Friend WithEvents mnuGoWebsiteNext As ToolStripMenuItem
    Friend WithEvents graDownload As GradientPanel
    Friend WithEvents prgDownload As ProgressBar
    Friend WithEvents labDownload As Label
    Friend WithEvents mnuArchiveBrowser As ToolStripMenuItem
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents mnuComics_Seperator1 As ToolStripSeparator
    Friend WithEvents mnuComics_DownloadAllUnread As ToolStripMenuItem
    Friend WithEvents mnuGoWebsiteFirst As ToolStripMenuItem
    Friend WithEvents mnuGoWebsiteLast As ToolStripMenuItem
    Friend WithEvents mnuEdit_Rotation_Seperator As ToolStripSeparator
    Friend WithEvents mnuEdit_Rotation_FlipHorizontal As ToolStripMenuItem
    Friend WithEvents mnuEdit_Rotation_FlipVertical As ToolStripMenuItem
    Friend WithEvents tmrScheduledDownloading As Timer
    Friend WithEvents mnuEdit_Zoom As ToolStripMenuItem
    Friend WithEvents mnuEdit_Zoom_In As ToolStripMenuItem
    Friend WithEvents mnuEdit_Zoom_Out As ToolStripMenuItem
    Friend WithEvents mnuComics_ThisComic As ToolStripMenuItem
    Friend WithEvents mnuComics_ThisComic_CatchUp As ToolStripMenuItem
    Friend WithEvents mnuComics_ThisComic_DownloadPrevious As ToolStripMenuItem
    Friend WithEvents ctxComics_Advanced_MarkAsUnreadDownloaded As ToolStripMenuItem
    Friend WithEvents labWelcome_Legend_NewDownloaded As Label
    Friend WithEvents picWelcome_NewDownloaded As PictureBox
    Friend WithEvents mnuComics_ThisComic_Seperator As ToolStripSeparator
    Friend WithEvents mnuComics_ThisComic_ArchiveBrowser As ToolStripMenuItem


#End Region

    ''' <summary>
    ''' A NotifyIcon appears in the notification area only while its Visible property is True and an
    ''' Icon is set, so declaring it here does not put it on screen.
    ''' </summary>
    Friend WithEvents Systray As NotifyIcon
    Friend WithEvents txtDocumentation As TextBox

    ''' <summary>
    ''' Starts as Normal, so code that reads it before any other state has been stored gets an
    ''' ordinary window state back.
    ''' </summary>
    Private PreviousWindowState As FormWindowState = FormWindowState.Normal
    ''' <summary>
    ''' Color is a structure, so both colour fields start as Color.Empty, whose IsEmpty is True,
    ''' until something assigns them.
    ''' </summary>
    Private PreviousMenuBackColor As Color
    Private PreviousMenuForeColor As Color

    ''' <summary>
    ''' Created by the field initializer with a 200 ms interval rather than in InitializeComponent,
    ''' and not added to components, so disposing the component container does not include it.
    ''' </summary>
    Private WithEvents tmrMinimiseOnStartup As New Timer With {.Interval = 200}
    ''' <summary>
    ''' IsMouseDown starts False, and MouseStartPoint, being a Point structure, starts at (0, 0)
    ''' until a value is stored in it.
    ''' </summary>
    Private IsMouseDown As Boolean
    Private MouseStartPoint As Point
    ''' <summary>
    ''' Same pattern as the startup timer, with a 100 ms interval; it is paired with the
    ''' HasSelectedIndexChanged flag below, which starts False.
    ''' </summary>
    Private WithEvents tmrSelectedIndexChanged As New Timer With {.Interval = 100}
    Private HasSelectedIndexChanged As Boolean
    ''' <summary>
    ''' Kept as a String with no initializer, so it holds Nothing until assigned.
    ''' </summary>
    Private LastCheckedTime As String

    ''' <summary>
    ''' InitializeComponent runs first so that the WithEvents control fields are filled before any
    ''' other code on the form touches them; until then each of them holds Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block ensures MyBase.Dispose runs even if disposing the component container
        ' throws, so the form's own window resources are still released.
        Try
            ' disposing is False when the call comes from a finalizer, where other managed objects
            ' may already have been finalized, so the container is disposed only on an explicit
            ' Dispose call.
            If disposing Then
                ' components is Nothing if nothing was ever assigned to it, so it is checked
                ' before its Dispose is called.
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
