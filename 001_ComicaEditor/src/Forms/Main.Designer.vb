Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtComic_Name = New System.Windows.Forms.TextBox
        Me.lvwComics = New System.Windows.Forms.ListView
        Me.colComics_Name = New System.Windows.Forms.ColumnHeader
        Me.cboSource = New System.Windows.Forms.ComboBox
        Me.txtComic_Publisher = New System.Windows.Forms.TextBox
        Me.txtComic_Url = New System.Windows.Forms.TextBox
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel
        Me.cboComic_Rating = New System.Windows.Forms.ComboBox
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton
        Me.tbrComics = New System.Windows.Forms.ToolStrip
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.graHeader = New VellaZa.Suite.Controls.GradientPanel
        Me.graBottom = New VellaZa.Suite.Controls.GradientPanel
        Me.GradientPanel1 = New VellaZa.Suite.Controls.GradientPanel
        Me.tbrComics.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtComic_Name
        '
        Me.txtComic_Name.Location = New System.Drawing.Point(75, 4)
        Me.txtComic_Name.Name = "txtComic_Name"
        Me.txtComic_Name.Size = New System.Drawing.Size(175, 21)
        Me.txtComic_Name.TabIndex = 3
        '
        'lvwComics
        '
        Me.lvwComics.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lvwComics.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colComics_Name})
        Me.lvwComics.FullRowSelect = True
        Me.lvwComics.GridLines = True
        Me.lvwComics.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvwComics.HideSelection = False
        Me.lvwComics.Location = New System.Drawing.Point(6, 88)
        Me.lvwComics.Name = "lvwComics"
        Me.lvwComics.Size = New System.Drawing.Size(175, 243)
        Me.lvwComics.TabIndex = 4
        Me.lvwComics.UseCompatibleStateImageBehavior = False
        Me.lvwComics.View = System.Windows.Forms.View.Details
        '
        'colComics_Name
        '
        Me.colComics_Name.Width = 152
        '
        'cboSource
        '
        Me.cboSource.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSource.FormattingEnabled = True
        Me.cboSource.Location = New System.Drawing.Point(6, 64)
        Me.cboSource.Name = "cboSource"
        Me.cboSource.Size = New System.Drawing.Size(176, 21)
        Me.cboSource.TabIndex = 5
        '
        'txtComic_Publisher
        '
        Me.txtComic_Publisher.Location = New System.Drawing.Point(75, 31)
        Me.txtComic_Publisher.Name = "txtComic_Publisher"
        Me.txtComic_Publisher.Size = New System.Drawing.Size(175, 21)
        Me.txtComic_Publisher.TabIndex = 7
        '
        'txtComic_Url
        '
        Me.txtComic_Url.Location = New System.Drawing.Point(59, 4)
        Me.txtComic_Url.Name = "txtComic_Url"
        Me.txtComic_Url.Size = New System.Drawing.Size(175, 21)
        Me.txtComic_Url.TabIndex = 9
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.Location = New System.Drawing.Point(2, 7)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(51, 13)
        Me.LinkLabel1.TabIndex = 10
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Comic Url"
        '
        'LinkLabel2
        '
        Me.LinkLabel2.AutoSize = True
        Me.LinkLabel2.Location = New System.Drawing.Point(19, 34)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(50, 13)
        Me.LinkLabel2.TabIndex = 11
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "Publisher"
        '
        'LinkLabel3
        '
        Me.LinkLabel3.AutoSize = True
        Me.LinkLabel3.Location = New System.Drawing.Point(3, 7)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(65, 13)
        Me.LinkLabel3.TabIndex = 12
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "Comic Name"
        '
        'LinkLabel4
        '
        Me.LinkLabel4.AutoSize = True
        Me.LinkLabel4.Location = New System.Drawing.Point(15, 34)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.Size = New System.Drawing.Size(38, 13)
        Me.LinkLabel4.TabIndex = 15
        Me.LinkLabel4.TabStop = True
        Me.LinkLabel4.Text = "Rating"
        '
        'cboComic_Rating
        '
        Me.cboComic_Rating.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboComic_Rating.FormattingEnabled = True
        Me.cboComic_Rating.Location = New System.Drawing.Point(59, 31)
        Me.cboComic_Rating.Name = "cboComic_Rating"
        Me.cboComic_Rating.Size = New System.Drawing.Size(175, 21)
        Me.cboComic_Rating.TabIndex = 16
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = Global.Comica.Editor.My.Resources.Resources.bookmark_blue_add
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "Add"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = Global.Comica.Editor.My.Resources.Resources.bookmark_blue_delete
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "Remove"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = Global.Comica.Editor.My.Resources.Resources.floppy_disk_yellow
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Save"
        '
        'tbrComics
        '
        Me.tbrComics.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbrComics.AutoSize = False
        Me.tbrComics.Dock = System.Windows.Forms.DockStyle.None
        Me.tbrComics.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tbrComics.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripSeparator1, Me.ToolStripButton3})
        Me.tbrComics.Location = New System.Drawing.Point(6, 332)
        Me.tbrComics.Name = "tbrComics"
        Me.tbrComics.Size = New System.Drawing.Size(175, 25)
        Me.tbrComics.TabIndex = 20
        Me.tbrComics.Text = "ToolStrip1"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(188, 88)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.LinkLabel3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtComic_Name)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtComic_Publisher)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LinkLabel2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.cboComic_Rating)
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtComic_Url)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LinkLabel1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.LinkLabel4)
        Me.SplitContainer1.Size = New System.Drawing.Size(498, 269)
        Me.SplitContainer1.SplitterDistance = 253
        Me.SplitContainer1.TabIndex = 22
        '
        'graHeader
        '
        Me.graHeader.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graHeader.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graHeader.BorderStyle = CType((VellaZa.Suite.Controls.GradientPanel.BorderFlags.Top Or VellaZa.Suite.Controls.GradientPanel.BorderFlags.Bottom), VellaZa.Suite.Controls.GradientPanel.BorderFlags)
        Me.graHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graHeader.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.graHeader.HorizontalAlignment = System.Drawing.StringAlignment.Center
        Me.graHeader.LeftColor = System.Drawing.SystemColors.Control
        Me.graHeader.Location = New System.Drawing.Point(188, 64)
        Me.graHeader.MiddleColor = System.Drawing.SystemColors.AppWorkspace
        Me.graHeader.Name = "graHeader"
        Me.graHeader.RightColor = System.Drawing.SystemColors.ControlLightLight
        Me.graHeader.Size = New System.Drawing.Size(498, 21)
        Me.graHeader.TabIndex = 21
        Me.graHeader.TextColor = System.Drawing.Color.Black
        Me.graHeader.TextString = ""
        Me.graHeader.TitleBodyOffsetX = 5
        Me.graHeader.TitleBodyOffsetY = 3
        Me.graHeader.TitleFont = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graHeader.VerticalAlignment = System.Drawing.StringAlignment.Center
        Me.graHeader.Visible = False
        '
        'graBottom
        '
        Me.graBottom.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.graBottom.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.graBottom.Button1Text = "Close"
        Me.graBottom.DisplayTopBorder = True
        Me.graBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.graBottom.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.graBottom.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.graBottom.HorizontalAlignment = System.Drawing.StringAlignment.Center
        Me.graBottom.LeftColor = System.Drawing.SystemColors.Control
        Me.graBottom.Location = New System.Drawing.Point(0, 360)
        Me.graBottom.MiddleColor = System.Drawing.SystemColors.AppWorkspace
        Me.graBottom.Name = "graBottom"
        Me.graBottom.RightColor = System.Drawing.SystemColors.ControlLightLight
        Me.graBottom.Size = New System.Drawing.Size(694, 37)
        Me.graBottom.TabIndex = 19
        Me.graBottom.TextColor = System.Drawing.Color.Black
        Me.graBottom.TextString = ""
        Me.graBottom.TitleBodyOffsetX = 74
        Me.graBottom.TitleBodyOffsetY = 10
        Me.graBottom.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.graBottom.VerticalAlignment = System.Drawing.StringAlignment.Center
        '
        'GradientPanel1
        '
        Me.GradientPanel1.Body = "I'm in your xmlz, editing your defz."
        Me.GradientPanel1.BorderHighlight = System.Drawing.SystemColors.ControlDark
        Me.GradientPanel1.BorderLowlight = System.Drawing.SystemColors.ControlLightLight
        Me.GradientPanel1.DisplayBottomBorder = True
        Me.GradientPanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GradientPanel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GradientPanel1.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.GradientPanel1.HorizontalAlignment = System.Drawing.StringAlignment.Center
        Me.GradientPanel1.Image = Global.Comica.Editor.My.Resources.Resources.bookmarks_preferences
        Me.GradientPanel1.ImageOffsetY = 3
        Me.GradientPanel1.LeftColor = System.Drawing.SystemColors.ControlLightLight
        Me.GradientPanel1.Location = New System.Drawing.Point(0, 0)
        Me.GradientPanel1.MiddleColor = System.Drawing.Color.LightBlue
        Me.GradientPanel1.Name = "GradientPanel1"
        Me.GradientPanel1.PanelStyle = VellaZa.Suite.Controls.GradientPanel.GradientStyle.Contracting
        Me.GradientPanel1.RightColor = System.Drawing.SystemColors.ControlLightLight
        Me.GradientPanel1.Size = New System.Drawing.Size(694, 58)
        Me.GradientPanel1.TabIndex = 0
        Me.GradientPanel1.TextColor = System.Drawing.Color.Black
        Me.GradientPanel1.TextString = ""
        Me.GradientPanel1.Title = "What do you think you're doing, sunshine?"
        Me.GradientPanel1.TitleBodyOffsetX = 74
        Me.GradientPanel1.TitleBodyOffsetY = 14
        Me.GradientPanel1.TitleFont = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.GradientPanel1.VerticalAlignment = System.Drawing.StringAlignment.Center
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(694, 397)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.graHeader)
        Me.Controls.Add(Me.tbrComics)
        Me.Controls.Add(Me.graBottom)
        Me.Controls.Add(Me.cboSource)
        Me.Controls.Add(Me.lvwComics)
        Me.Controls.Add(Me.GradientPanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaximizeBox = False
        Me.Name = "Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Comica : Comic Definition Editor"
        Me.tbrComics.ResumeLayout(False)
        Me.tbrComics.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GradientPanel1 As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents txtComic_Name As System.Windows.Forms.TextBox
    Friend WithEvents lvwComics As System.Windows.Forms.ListView
    Friend WithEvents cboSource As System.Windows.Forms.ComboBox
    Friend WithEvents colComics_Name As System.Windows.Forms.ColumnHeader
    Friend WithEvents txtComic_Publisher As System.Windows.Forms.TextBox
    Friend WithEvents txtComic_Url As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel4 As System.Windows.Forms.LinkLabel
    Friend WithEvents cboComic_Rating As System.Windows.Forms.ComboBox
    Friend WithEvents graBottom As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbrComics As System.Windows.Forms.ToolStrip
    Friend WithEvents graHeader As VellaZa.Suite.Controls.GradientPanel
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer

End Class
End Namespace
