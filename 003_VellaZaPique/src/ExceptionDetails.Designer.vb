<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExceptionDetails
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExceptionDetails))
        Me.graTop = New System.Windows.Forms.Panel()
        Me.labBody = New System.Windows.Forms.Label()
        Me.labTitle = New System.Windows.Forms.Label()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.cmdOkay = New System.Windows.Forms.Button()
        Me.grpAction = New System.Windows.Forms.GroupBox()
        Me.optActionExit = New System.Windows.Forms.RadioButton()
        Me.optActionContinue = New System.Windows.Forms.RadioButton()
        Me.grpSubmit = New System.Windows.Forms.GroupBox()
        Me.chkReportError = New System.Windows.Forms.CheckBox()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.txtComments = New System.Windows.Forms.TextBox()
        Me.txtReport = New System.Windows.Forms.TextBox()
        Me.ctxReport = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lnkWhatIsSent = New System.Windows.Forms.LinkLabel()
        Me.tmrSetFocus = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lnkWhatIsPique = New System.Windows.Forms.LinkLabel()
        Me.tabMain = New System.Windows.Forms.TabControl()
        Me.pagReport = New System.Windows.Forms.TabPage()
        Me.pagComments = New System.Windows.Forms.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.pagFeedback = New System.Windows.Forms.TabPage()
        Me.lnkPiqueSite = New System.Windows.Forms.LinkLabel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.imlImages = New System.Windows.Forms.ImageList(Me.components)
        Me.picWhatIsPique = New System.Windows.Forms.PictureBox()
        Me.picWhatIsSent = New System.Windows.Forms.PictureBox()
        Me.sepBottom = New VellaZa.Pique.Controls.Seperator()
        Me.sepTop = New VellaZa.Pique.Controls.Seperator()
        Me.graTop.SuspendLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpAction.SuspendLayout()
        Me.grpSubmit.SuspendLayout()
        Me.ctxReport.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.pagReport.SuspendLayout()
        Me.pagComments.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pagFeedback.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWhatIsPique, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWhatIsSent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'graTop
        '
        Me.graTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.graTop.BackColor = System.Drawing.Color.White
        Me.graTop.Controls.Add(Me.labBody)
        Me.graTop.Controls.Add(Me.labTitle)
        Me.graTop.Controls.Add(Me.picLogo)
        Me.graTop.Location = New System.Drawing.Point(-13, -22)
        Me.graTop.Name = "graTop"
        Me.graTop.Size = New System.Drawing.Size(563, 91)
        Me.graTop.TabIndex = 3
        '
        'labBody
        '
        Me.labBody.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.labBody.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.labBody.Location = New System.Drawing.Point(78, 43)
        Me.labBody.Name = "labBody"
        Me.labBody.Size = New System.Drawing.Size(458, 41)
        Me.labBody.TabIndex = 2
        Me.labBody.Text = "... description ..."
        '
        'labTitle
        '
        Me.labTitle.AutoSize = True
        Me.labTitle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.labTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labTitle.Location = New System.Drawing.Point(78, 29)
        Me.labTitle.Name = "labTitle"
        Me.labTitle.Size = New System.Drawing.Size(176, 13)
        Me.labTitle.TabIndex = 1
        Me.labTitle.Text = "A Program Error Has Occurred"
        '
        'picLogo
        '
        Me.picLogo.Image = My.Resources.Resources.error48
        Me.picLogo.Location = New System.Drawing.Point(21, 33)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(48, 48)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogo.TabIndex = 0
        Me.picLogo.TabStop = False
        '
        'cmdOkay
        '
        Me.cmdOkay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOkay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOkay.Location = New System.Drawing.Point(428, 381)
        Me.cmdOkay.Name = "cmdOkay"
        Me.cmdOkay.Size = New System.Drawing.Size(94, 25)
        Me.cmdOkay.TabIndex = 5
        Me.cmdOkay.Text = "Okay"
        Me.ToolTip.SetToolTip(Me.cmdOkay, "Carry out the selected actions and close this window")
        Me.cmdOkay.UseVisualStyleBackColor = True
        '
        'grpAction
        '
        Me.grpAction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpAction.Controls.Add(Me.optActionExit)
        Me.grpAction.Controls.Add(Me.optActionContinue)
        Me.grpAction.Location = New System.Drawing.Point(7, 76)
        Me.grpAction.Name = "grpAction"
        Me.grpAction.Size = New System.Drawing.Size(327, 49)
        Me.grpAction.TabIndex = 6
        Me.grpAction.TabStop = False
        Me.grpAction.Text = "What would you like to do?"
        '
        'optActionExit
        '
        Me.optActionExit.AutoSize = True
        Me.optActionExit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optActionExit.Location = New System.Drawing.Point(132, 20)
        Me.optActionExit.Name = "optActionExit"
        Me.optActionExit.Size = New System.Drawing.Size(180, 18)
        Me.optActionExit.TabIndex = 1
        Me.optActionExit.Text = "Immediately exit the application."
        Me.ToolTip.SetToolTip(Me.optActionExit, "Select this option to immediately exit the application. This is the recommended " & _
                "action.")
        Me.optActionExit.UseVisualStyleBackColor = True
        '
        'optActionContinue
        '
        Me.optActionContinue.AutoSize = True
        Me.optActionContinue.Checked = True
        Me.optActionContinue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optActionContinue.Location = New System.Drawing.Point(17, 20)
        Me.optActionContinue.Name = "optActionContinue"
        Me.optActionContinue.Size = New System.Drawing.Size(114, 18)
        Me.optActionContinue.TabIndex = 0
        Me.optActionContinue.TabStop = True
        Me.optActionContinue.Text = "Try and continue."
        Me.ToolTip.SetToolTip(Me.optActionContinue, "Select this option if you would like the application to attempt to carry on")
        Me.optActionContinue.UseVisualStyleBackColor = True
        '
        'grpSubmit
        '
        Me.grpSubmit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSubmit.Controls.Add(Me.chkReportError)
        Me.grpSubmit.Location = New System.Drawing.Point(346, 76)
        Me.grpSubmit.Name = "grpSubmit"
        Me.grpSubmit.Size = New System.Drawing.Size(174, 49)
        Me.grpSubmit.TabIndex = 7
        Me.grpSubmit.TabStop = False
        Me.grpSubmit.Text = "Report this error?"
        '
        'chkReportError
        '
        Me.chkReportError.AutoSize = True
        Me.chkReportError.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkReportError.Location = New System.Drawing.Point(16, 20)
        Me.chkReportError.Name = "chkReportError"
        Me.chkReportError.Size = New System.Drawing.Size(131, 18)
        Me.chkReportError.TabIndex = 0
        Me.chkReportError.Text = "Yes, submit the error."
        Me.ToolTip.SetToolTip(Me.chkReportError, "Tick this if you would like to send this error to us for debugging purposes")
        Me.chkReportError.UseVisualStyleBackColor = True
        '
        'txtEmail
        '
        Me.txtEmail.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtEmail.Location = New System.Drawing.Point(133, 51)
        Me.txtEmail.MaxLength = 512
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(355, 21)
        Me.txtEmail.TabIndex = 1
        '
        'txtComments
        '
        Me.txtComments.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtComments.Location = New System.Drawing.Point(1, 43)
        Me.txtComments.MaxLength = 512
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtComments.Size = New System.Drawing.Size(504, 165)
        Me.txtComments.TabIndex = 0
        '
        'txtReport
        '
        Me.txtReport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReport.BackColor = System.Drawing.SystemColors.Window
        Me.txtReport.ContextMenuStrip = Me.ctxReport
        Me.txtReport.Location = New System.Drawing.Point(1, 3)
        Me.txtReport.Multiline = True
        Me.txtReport.Name = "txtReport"
        Me.txtReport.ReadOnly = True
        Me.txtReport.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtReport.Size = New System.Drawing.Size(504, 205)
        Me.txtReport.TabIndex = 2
        '
        'ctxReport
        '
        Me.ctxReport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToClipboardToolStripMenuItem})
        Me.ctxReport.Name = "ctxReport"
        Me.ctxReport.Size = New System.Drawing.Size(172, 26)
        '
        'CopyToClipboardToolStripMenuItem
        '
        Me.CopyToClipboardToolStripMenuItem.Image = My.Resources.Resources.copy16
        Me.CopyToClipboardToolStripMenuItem.Name = "CopyToClipboardToolStripMenuItem"
        Me.CopyToClipboardToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.CopyToClipboardToolStripMenuItem.Text = "Copy to Clipboard"
        '
        'lnkWhatIsSent
        '
        Me.lnkWhatIsSent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkWhatIsSent.AutoSize = True
        Me.lnkWhatIsSent.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkWhatIsSent.Location = New System.Drawing.Point(26, 386)
        Me.lnkWhatIsSent.Name = "lnkWhatIsSent"
        Me.lnkWhatIsSent.Size = New System.Drawing.Size(204, 13)
        Me.lnkWhatIsSent.TabIndex = 9
        Me.lnkWhatIsSent.TabStop = True
        Me.lnkWhatIsSent.Text = "What information is sent with the report?"
        Me.ToolTip.SetToolTip(Me.lnkWhatIsSent, "Privacy information")
        '
        'tmrSetFocus
        '
        Me.tmrSetFocus.Interval = 25
        '
        'lnkWhatIsPique
        '
        Me.lnkWhatIsPique.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkWhatIsPique.AutoSize = True
        Me.lnkWhatIsPique.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkWhatIsPique.Location = New System.Drawing.Point(254, 387)
        Me.lnkWhatIsPique.Name = "lnkWhatIsPique"
        Me.lnkWhatIsPique.Size = New System.Drawing.Size(77, 13)
        Me.lnkWhatIsPique.TabIndex = 11
        Me.lnkWhatIsPique.TabStop = True
        Me.lnkWhatIsPique.Text = "What is Pique?"
        Me.ToolTip.SetToolTip(Me.lnkWhatIsPique, "Information on this exception-handling software ...")
        '
        'tabMain
        '
        Me.tabMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabMain.Controls.Add(Me.pagReport)
        Me.tabMain.Controls.Add(Me.pagComments)
        Me.tabMain.Controls.Add(Me.pagFeedback)
        Me.tabMain.ImageList = Me.imlImages
        Me.tabMain.Location = New System.Drawing.Point(7, 131)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        Me.tabMain.Size = New System.Drawing.Size(516, 237)
        Me.tabMain.TabIndex = 3
        '
        'pagReport
        '
        Me.pagReport.Controls.Add(Me.txtReport)
        Me.pagReport.ImageKey = "document.png"
        Me.pagReport.Location = New System.Drawing.Point(4, 23)
        Me.pagReport.Name = "pagReport"
        Me.pagReport.Padding = New System.Windows.Forms.Padding(3)
        Me.pagReport.Size = New System.Drawing.Size(508, 210)
        Me.pagReport.TabIndex = 0
        Me.pagReport.Text = "Report"
        Me.pagReport.UseVisualStyleBackColor = True
        '
        'pagComments
        '
        Me.pagComments.Controls.Add(Me.Label1)
        Me.pagComments.Controls.Add(Me.txtComments)
        Me.pagComments.Controls.Add(Me.PictureBox1)
        Me.pagComments.ImageKey = "user_message.png"
        Me.pagComments.Location = New System.Drawing.Point(4, 23)
        Me.pagComments.Name = "pagComments"
        Me.pagComments.Padding = New System.Windows.Forms.Padding(3)
        Me.pagComments.Size = New System.Drawing.Size(508, 210)
        Me.pagComments.TabIndex = 1
        Me.pagComments.Text = "Your Comments"
        Me.pagComments.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label1.Location = New System.Drawing.Point(41, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(459, 32)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Use the textbox below to enter anything you think may be relevant to this error o" & _
            "ccurring. For example, what you were doing just before the error occurred. Be as" & _
            " verbose as required."
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.about
        Me.PictureBox1.Location = New System.Drawing.Point(5, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'pagFeedback
        '
        Me.pagFeedback.Controls.Add(Me.lnkPiqueSite)
        Me.pagFeedback.Controls.Add(Me.Label5)
        Me.pagFeedback.Controls.Add(Me.Label4)
        Me.pagFeedback.Controls.Add(Me.Label2)
        Me.pagFeedback.Controls.Add(Me.Label3)
        Me.pagFeedback.Controls.Add(Me.txtEmail)
        Me.pagFeedback.Controls.Add(Me.PictureBox3)
        Me.pagFeedback.Controls.Add(Me.PictureBox2)
        Me.pagFeedback.ImageKey = "messages.png"
        Me.pagFeedback.Location = New System.Drawing.Point(4, 23)
        Me.pagFeedback.Name = "pagFeedback"
        Me.pagFeedback.Size = New System.Drawing.Size(508, 210)
        Me.pagFeedback.TabIndex = 2
        Me.pagFeedback.Text = "Feedback"
        Me.pagFeedback.UseVisualStyleBackColor = True
        '
        'lnkPiqueSite
        '
        Me.lnkPiqueSite.AutoSize = True
        Me.lnkPiqueSite.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.lnkPiqueSite.Location = New System.Drawing.Point(204, 88)
        Me.lnkPiqueSite.Name = "lnkPiqueSite"
        Me.lnkPiqueSite.Size = New System.Drawing.Size(145, 13)
        Me.lnkPiqueSite.TabIndex = 9
        Me.lnkPiqueSite.TabStop = True
        Me.lnkPiqueSite.Text = "http://pique.example"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(133, 75)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(355, 29)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Alternatively, you can keep up-to-date on your report by checking the website her" & _
            "e:"
        '
        'Label4
        '
        Me.Label4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.Location = New System.Drawing.Point(41, 170)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(447, 30)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Your email address will only be used to give you updates on the progress of your " & _
            "report. It will not be used for other purposes and will not be provided to other" & _
            " parties."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(41, 54)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Email Address"
        '
        'Label3
        '
        Me.Label3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label3.Location = New System.Drawing.Point(41, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(459, 32)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "If you would like to be kept up-to-date on what happens with your report, then pl" & _
            "ease enter your email address in the box provided. Please note that updates canno" & _
            "t be guaranteed."
        '
        'PictureBox3
        '
        Me.PictureBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox3.Image = My.Resources.Resources.lock_preferences
        Me.PictureBox3.Location = New System.Drawing.Point(13, 171)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(24, 24)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox3.TabIndex = 7
        Me.PictureBox3.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.about
        Me.PictureBox2.Location = New System.Drawing.Point(5, 5)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox2.TabIndex = 3
        Me.PictureBox2.TabStop = False
        '
        'imlImages
        '
        Me.imlImages.ImageStream = CType(resources.GetObject("imlImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlImages.TransparentColor = System.Drawing.Color.Transparent
        Me.imlImages.Images.SetKeyName(0, "document.png")
        Me.imlImages.Images.SetKeyName(1, "user_message.png")
        Me.imlImages.Images.SetKeyName(2, "messages.png")
        '
        'picWhatIsPique
        '
        Me.picWhatIsPique.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picWhatIsPique.Image = My.Resources.Resources.bug2
        Me.picWhatIsPique.Location = New System.Drawing.Point(236, 386)
        Me.picWhatIsPique.Name = "picWhatIsPique"
        Me.picWhatIsPique.Size = New System.Drawing.Size(16, 16)
        Me.picWhatIsPique.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picWhatIsPique.TabIndex = 12
        Me.picWhatIsPique.TabStop = False
        '
        'picWhatIsSent
        '
        Me.picWhatIsSent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.picWhatIsSent.Image = My.Resources.Resources.about16
        Me.picWhatIsSent.Location = New System.Drawing.Point(8, 385)
        Me.picWhatIsSent.Name = "picWhatIsSent"
        Me.picWhatIsSent.Size = New System.Drawing.Size(16, 16)
        Me.picWhatIsSent.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picWhatIsSent.TabIndex = 10
        Me.picWhatIsSent.TabStop = False
        '
        'sepBottom
        '
        Me.sepBottom.Alignment = VellaZa.Pique.Controls.Seperator.ENum_Alignment.Horizontal
        Me.sepBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sepBottom.BackColor = System.Drawing.SystemColors.Control
        Me.sepBottom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sepBottom.Location = New System.Drawing.Point(-21, 366)
        Me.sepBottom.Name = "sepBottom"
        Me.sepBottom.Size = New System.Drawing.Size(580, 14)
        Me.sepBottom.TabIndex = 4
        Me.sepBottom.TextString = Nothing
        '
        'sepTop
        '
        Me.sepTop.Alignment = VellaZa.Pique.Controls.Seperator.ENum_Alignment.Horizontal
        Me.sepTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.sepTop.BackColor = System.Drawing.SystemColors.Control
        Me.sepTop.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sepTop.Location = New System.Drawing.Point(-21, 61)
        Me.sepTop.Name = "sepTop"
        Me.sepTop.Size = New System.Drawing.Size(646, 14)
        Me.sepTop.TabIndex = 2
        Me.sepTop.TextString = Nothing
        '
        'ExceptionDetails
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(528, 412)
        Me.Controls.Add(Me.picWhatIsPique)
        Me.Controls.Add(Me.lnkWhatIsPique)
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.picWhatIsSent)
        Me.Controls.Add(Me.lnkWhatIsSent)
        Me.Controls.Add(Me.grpSubmit)
        Me.Controls.Add(Me.grpAction)
        Me.Controls.Add(Me.cmdOkay)
        Me.Controls.Add(Me.sepBottom)
        Me.Controls.Add(Me.graTop)
        Me.Controls.Add(Me.sepTop)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(544, 30000)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(544, 448)
        Me.Name = "ExceptionDetails"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Pique by Alex Sample"
        Me.TopMost = True
        Me.graTop.ResumeLayout(False)
        Me.graTop.PerformLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpAction.ResumeLayout(False)
        Me.grpAction.PerformLayout()
        Me.grpSubmit.ResumeLayout(False)
        Me.grpSubmit.PerformLayout()
        Me.ctxReport.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.pagReport.ResumeLayout(False)
        Me.pagReport.PerformLayout()
        Me.pagComments.ResumeLayout(False)
        Me.pagComments.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pagFeedback.ResumeLayout(False)
        Me.pagFeedback.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWhatIsPique, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWhatIsSent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents graTop As System.Windows.Forms.Panel
    Friend WithEvents sepTop As VellaZa.Pique.Controls.Seperator
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents sepBottom As VellaZa.Pique.Controls.Seperator
    Friend WithEvents cmdOkay As System.Windows.Forms.Button
    Friend WithEvents labBody As System.Windows.Forms.Label
    Friend WithEvents labTitle As System.Windows.Forms.Label
    Friend WithEvents grpAction As System.Windows.Forms.GroupBox
    Friend WithEvents optActionExit As System.Windows.Forms.RadioButton
    Friend WithEvents optActionContinue As System.Windows.Forms.RadioButton
    Friend WithEvents grpSubmit As System.Windows.Forms.GroupBox
    Friend WithEvents chkReportError As System.Windows.Forms.CheckBox
    Friend WithEvents txtReport As System.Windows.Forms.TextBox
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents lnkWhatIsSent As System.Windows.Forms.LinkLabel
    Friend WithEvents picWhatIsSent As System.Windows.Forms.PictureBox
    Friend WithEvents ctxReport As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrSetFocus As System.Windows.Forms.Timer
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents pagReport As System.Windows.Forms.TabPage
    Friend WithEvents pagComments As System.Windows.Forms.TabPage
    Friend WithEvents pagFeedback As System.Windows.Forms.TabPage
    Friend WithEvents imlImages As System.Windows.Forms.ImageList
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lnkPiqueSite As System.Windows.Forms.LinkLabel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents picWhatIsPique As System.Windows.Forms.PictureBox
    Friend WithEvents lnkWhatIsPique As System.Windows.Forms.LinkLabel
End Class
