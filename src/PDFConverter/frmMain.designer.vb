Namespace PDFConverter
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.mainMenu = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenDirectoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClearTaskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TechnicialSupportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FeedbackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblOutputFormat = New System.Windows.Forms.Label()
        Me.mainStatus = New System.Windows.Forms.StatusStrip()
        Me.lblItemsCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.popupMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddFilesPopupMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFolderPopupMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClearTaskPopupMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblOutput = New System.Windows.Forms.Label()
        Me.txtOutput = New System.Windows.Forms.TextBox()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.btnOpenFolder = New System.Windows.Forms.Button()
        Me.btnConvert = New System.Windows.Forms.Button()
        Me.cmbOutputFormat = New System.Windows.Forms.ComboBox()
        Me.tabControl = New System.Windows.Forms.TabControl()
        Me.tabpageConvertFromPdf = New System.Windows.Forms.TabPage()
        Me.tabpageConvertToPdf = New System.Windows.Forms.TabPage()
        Me.tabpageMergePDF = New System.Windows.Forms.TabPage()
        Me.panelFromPdf = New PDFConverter.ucDragablePanel()
        Me.panelToPdf = New PDFConverter.ucDragablePanel()
        Me.panelMergePdf = New PDFConverter.ucDragablePanel()
        Me.btnMessage = New PDFConverter.ucImageButton()
        Me.btnAccount = New PDFConverter.ucImageButton()
        Me.mainMenu.SuspendLayout()
        Me.mainStatus.SuspendLayout()
        Me.popupMenu.SuspendLayout()
        Me.tabControl.SuspendLayout()
        Me.tabpageConvertFromPdf.SuspendLayout()
        Me.tabpageConvertToPdf.SuspendLayout()
        Me.tabpageMergePDF.SuspendLayout()
        CType(Me.btnMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnAccount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mainMenu
        '
        Me.mainMenu.BackColor = System.Drawing.Color.White
        Me.mainMenu.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.mainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.LanguageToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.mainMenu.Location = New System.Drawing.Point(0, 0)
        Me.mainMenu.Name = "mainMenu"
        Me.mainMenu.Padding = New System.Windows.Forms.Padding(7, 2, 0, 2)
        Me.mainMenu.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.mainMenu.Size = New System.Drawing.Size(544, 24)
        Me.mainMenu.TabIndex = 0
        Me.mainMenu.Text = "mainMenu"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenFilesToolStripMenuItem, Me.OpenDirectoryToolStripMenuItem, Me.ToolStripMenuItem1, Me.ClearTaskToolStripMenuItem, Me.ToolStripMenuItem3, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'OpenFilesToolStripMenuItem
        '
        Me.OpenFilesToolStripMenuItem.Name = "OpenFilesToolStripMenuItem"
        Me.OpenFilesToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.OpenFilesToolStripMenuItem.Text = "Open Files..."
        '
        'OpenDirectoryToolStripMenuItem
        '
        Me.OpenDirectoryToolStripMenuItem.Name = "OpenDirectoryToolStripMenuItem"
        Me.OpenDirectoryToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.OpenDirectoryToolStripMenuItem.Text = "Open Directory..."
        Me.OpenDirectoryToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(160, 6)
        Me.ToolStripMenuItem1.Visible = False
        '
        'ClearTaskToolStripMenuItem
        '
        Me.ClearTaskToolStripMenuItem.Name = "ClearTaskToolStripMenuItem"
        Me.ClearTaskToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.ClearTaskToolStripMenuItem.Text = "Clear task"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(160, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.ExitToolStripMenuItem.Text = "Exit"
        '
        'LanguageToolStripMenuItem
        '
        Me.LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        Me.LanguageToolStripMenuItem.Size = New System.Drawing.Size(71, 20)
        Me.LanguageToolStripMenuItem.Text = "Language"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TechnicialSupportToolStripMenuItem, Me.FeedbackToolStripMenuItem, Me.ToolStripMenuItem2, Me.CheckForUpdatesToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'TechnicialSupportToolStripMenuItem
        '
        Me.TechnicialSupportToolStripMenuItem.Name = "TechnicialSupportToolStripMenuItem"
        Me.TechnicialSupportToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.TechnicialSupportToolStripMenuItem.Text = "Technicial Support"
        '
        'FeedbackToolStripMenuItem
        '
        Me.FeedbackToolStripMenuItem.Name = "FeedbackToolStripMenuItem"
        Me.FeedbackToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.FeedbackToolStripMenuItem.Text = "Feedback"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(176, 6)
        '
        'CheckForUpdatesToolStripMenuItem
        '
        Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
        Me.CheckForUpdatesToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.CheckForUpdatesToolStripMenuItem.Text = "Check for updates..."
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.AboutToolStripMenuItem.Text = "About.."
        '
        'lblOutputFormat
        '
        Me.lblOutputFormat.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblOutputFormat.AutoSize = True
        Me.lblOutputFormat.Location = New System.Drawing.Point(36, 507)
        Me.lblOutputFormat.Name = "lblOutputFormat"
        Me.lblOutputFormat.Size = New System.Drawing.Size(88, 15)
        Me.lblOutputFormat.TabIndex = 7
        Me.lblOutputFormat.Text = "Output Format:"
        '
        'mainStatus
        '
        Me.mainStatus.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.mainStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblItemsCount})
        Me.mainStatus.Location = New System.Drawing.Point(0, 589)
        Me.mainStatus.Name = "mainStatus"
        Me.mainStatus.Size = New System.Drawing.Size(544, 22)
        Me.mainStatus.TabIndex = 9
        Me.mainStatus.Text = "StatusStrip1"
        '
        'lblItemsCount
        '
        Me.lblItemsCount.BackColor = System.Drawing.Color.Transparent
        Me.lblItemsCount.Name = "lblItemsCount"
        Me.lblItemsCount.Size = New System.Drawing.Size(51, 17)
        Me.lblItemsCount.Text = "10 items"
        '
        'popupMenu
        '
        Me.popupMenu.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.popupMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddFilesPopupMenuItem, Me.OpenFolderPopupMenuItem, Me.ToolStripMenuItem4, Me.ClearTaskPopupMenuItem})
        Me.popupMenu.Name = "popupMenu"
        Me.popupMenu.Size = New System.Drawing.Size(147, 76)
        '
        'AddFilesPopupMenuItem
        '
        Me.AddFilesPopupMenuItem.Name = "AddFilesPopupMenuItem"
        Me.AddFilesPopupMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.AddFilesPopupMenuItem.Text = "Add files..."
        '
        'OpenFolderPopupMenuItem
        '
        Me.OpenFolderPopupMenuItem.Name = "OpenFolderPopupMenuItem"
        Me.OpenFolderPopupMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.OpenFolderPopupMenuItem.Text = "Open folder..."
        Me.OpenFolderPopupMenuItem.Visible = False
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(143, 6)
        '
        'ClearTaskPopupMenuItem
        '
        Me.ClearTaskPopupMenuItem.Name = "ClearTaskPopupMenuItem"
        Me.ClearTaskPopupMenuItem.Size = New System.Drawing.Size(146, 22)
        Me.ClearTaskPopupMenuItem.Text = "Clear task"
        '
        'lblOutput
        '
        Me.lblOutput.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblOutput.AutoSize = True
        Me.lblOutput.Location = New System.Drawing.Point(13, 544)
        Me.lblOutput.Name = "lblOutput"
        Me.lblOutput.Size = New System.Drawing.Size(46, 15)
        Me.lblOutput.TabIndex = 12
        Me.lblOutput.Text = "Output:"
        '
        'txtOutput
        '
        Me.txtOutput.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOutput.BackColor = System.Drawing.Color.White
        Me.txtOutput.Location = New System.Drawing.Point(66, 543)
        Me.txtOutput.Name = "txtOutput"
        Me.txtOutput.ReadOnly = True
        Me.txtOutput.Size = New System.Drawing.Size(176, 21)
        Me.txtOutput.TabIndex = 13
        '
        'btnBrowse
        '
        Me.btnBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBrowse.AutoSize = True
        Me.btnBrowse.Location = New System.Drawing.Point(248, 534)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(39, 41)
        Me.btnBrowse.TabIndex = 14
        Me.btnBrowse.Text = "..."
        Me.btnBrowse.UseCompatibleTextRendering = True
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'btnOpenFolder
        '
        Me.btnOpenFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenFolder.AutoSize = True
        Me.btnOpenFolder.Location = New System.Drawing.Point(301, 534)
        Me.btnOpenFolder.Name = "btnOpenFolder"
        Me.btnOpenFolder.Size = New System.Drawing.Size(83, 39)
        Me.btnOpenFolder.TabIndex = 15
        Me.btnOpenFolder.Text = "Open"
        Me.btnOpenFolder.UseVisualStyleBackColor = True
        '
        'btnConvert
        '
        Me.btnConvert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConvert.AutoSize = True
        Me.btnConvert.Location = New System.Drawing.Point(425, 512)
        Me.btnConvert.Name = "btnConvert"
        Me.btnConvert.Size = New System.Drawing.Size(106, 39)
        Me.btnConvert.TabIndex = 16
        Me.btnConvert.Text = "Convert"
        Me.btnConvert.UseVisualStyleBackColor = True
        '
        'cmbOutputFormat
        '
        Me.cmbOutputFormat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbOutputFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOutputFormat.FormattingEnabled = True
        Me.cmbOutputFormat.Location = New System.Drawing.Point(141, 504)
        Me.cmbOutputFormat.Name = "cmbOutputFormat"
        Me.cmbOutputFormat.Size = New System.Drawing.Size(243, 23)
        Me.cmbOutputFormat.TabIndex = 19
        '
        'tabControl
        '
        Me.tabControl.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabControl.Controls.Add(Me.tabpageConvertFromPdf)
        Me.tabControl.Controls.Add(Me.tabpageConvertToPdf)
        Me.tabControl.Controls.Add(Me.tabpageMergePDF)
        Me.tabControl.Location = New System.Drawing.Point(9, 40)
        Me.tabControl.Margin = New System.Windows.Forms.Padding(0)
        Me.tabControl.Name = "tabControl"
        Me.tabControl.Padding = New System.Drawing.Point(0, 0)
        Me.tabControl.SelectedIndex = 0
        Me.tabControl.Size = New System.Drawing.Size(532, 462)
        Me.tabControl.TabIndex = 0
        '
        'tabpageConvertFromPdf
        '
        Me.tabpageConvertFromPdf.Controls.Add(Me.panelFromPdf)
        Me.tabpageConvertFromPdf.Location = New System.Drawing.Point(4, 24)
        Me.tabpageConvertFromPdf.Margin = New System.Windows.Forms.Padding(0)
        Me.tabpageConvertFromPdf.Name = "tabpageConvertFromPdf"
        Me.tabpageConvertFromPdf.Size = New System.Drawing.Size(524, 434)
        Me.tabpageConvertFromPdf.TabIndex = 0
        Me.tabpageConvertFromPdf.Text = "Convert From PDF"
        Me.tabpageConvertFromPdf.UseVisualStyleBackColor = True
        '
        'tabpageConvertToPdf
        '
        Me.tabpageConvertToPdf.Controls.Add(Me.panelToPdf)
        Me.tabpageConvertToPdf.Location = New System.Drawing.Point(4, 22)
        Me.tabpageConvertToPdf.Margin = New System.Windows.Forms.Padding(0)
        Me.tabpageConvertToPdf.Name = "tabpageConvertToPdf"
        Me.tabpageConvertToPdf.Size = New System.Drawing.Size(524, 436)
        Me.tabpageConvertToPdf.TabIndex = 1
        Me.tabpageConvertToPdf.Text = "Convert To PDF"
        Me.tabpageConvertToPdf.UseVisualStyleBackColor = True
        '
        'tabpageMergePDF
        '
        Me.tabpageMergePDF.Controls.Add(Me.panelMergePdf)
        Me.tabpageMergePDF.Location = New System.Drawing.Point(4, 24)
        Me.tabpageMergePDF.Margin = New System.Windows.Forms.Padding(0)
        Me.tabpageMergePDF.Name = "tabpageMergePDF"
        Me.tabpageMergePDF.Size = New System.Drawing.Size(524, 434)
        Me.tabpageMergePDF.TabIndex = 2
        Me.tabpageMergePDF.Text = "Merge PDF"
        Me.tabpageMergePDF.UseVisualStyleBackColor = True
        '
        'panelFromPdf
        '
        Me.panelFromPdf.AllowDrop = True
        Me.panelFromPdf.AllowedDragFileExtensions = Nothing
        Me.panelFromPdf.AutoScroll = True
        Me.panelFromPdf.BackColor = System.Drawing.Color.White
        Me.panelFromPdf.ContextMenuStrip = Me.popupMenu
        Me.panelFromPdf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelFromPdf.Location = New System.Drawing.Point(0, 0)
        Me.panelFromPdf.Margin = New System.Windows.Forms.Padding(0)
        Me.panelFromPdf.Name = "panelFromPdf"
        Me.panelFromPdf.Size = New System.Drawing.Size(524, 434)
        Me.panelFromPdf.TabIndex = 1
        '
        'panelToPdf
        '
        Me.panelToPdf.AllowDrop = True
        Me.panelToPdf.AllowedDragFileExtensions = Nothing
        Me.panelToPdf.AutoScroll = True
        Me.panelToPdf.BackColor = System.Drawing.Color.White
        Me.panelToPdf.ContextMenuStrip = Me.popupMenu
        Me.panelToPdf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelToPdf.Location = New System.Drawing.Point(0, 0)
        Me.panelToPdf.Margin = New System.Windows.Forms.Padding(0)
        Me.panelToPdf.Name = "panelToPdf"
        Me.panelToPdf.Size = New System.Drawing.Size(524, 434)
        Me.panelToPdf.TabIndex = 2
        '
        'panelMergePdf
        '
        Me.panelMergePdf.AllowDrop = True
        Me.panelMergePdf.AllowedDragFileExtensions = Nothing
        Me.panelMergePdf.AutoScroll = True
        Me.panelMergePdf.BackColor = System.Drawing.Color.White
        Me.panelMergePdf.ContextMenuStrip = Me.popupMenu
        Me.panelMergePdf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelMergePdf.Location = New System.Drawing.Point(3, 3)
        Me.panelMergePdf.Margin = New System.Windows.Forms.Padding(0)
        Me.panelMergePdf.Name = "panelMergePdf"
        Me.panelMergePdf.Size = New System.Drawing.Size(518, 428)
        Me.panelMergePdf.TabIndex = 2
        '
        'btnMessage
        '
        Me.btnMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMessage.Image = My.Resources.Resources.message
        Me.btnMessage.ImageMouseDown = My.Resources.Resources.message_down
        Me.btnMessage.ImageMouseHover = My.Resources.Resources.message_hover
        Me.btnMessage.ImageNormal = My.Resources.Resources.message
        Me.btnMessage.Location = New System.Drawing.Point(511, 10)
        Me.btnMessage.Name = "btnMessage"
        Me.btnMessage.Size = New System.Drawing.Size(18, 18)
        Me.btnMessage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.btnMessage.TabIndex = 18
        Me.btnMessage.TabStop = False
        '
        'btnAccount
        '
        Me.btnAccount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAccount.Image = My.Resources.Resources.account_normal
        Me.btnAccount.ImageMouseDown = My.Resources.Resources.account_down
        Me.btnAccount.ImageMouseHover = My.Resources.Resources.account_hover
        Me.btnAccount.ImageNormal = My.Resources.Resources.account_normal
        Me.btnAccount.Location = New System.Drawing.Point(475, 10)
        Me.btnAccount.Name = "btnAccount"
        Me.btnAccount.Size = New System.Drawing.Size(18, 18)
        Me.btnAccount.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.btnAccount.TabIndex = 17
        Me.btnAccount.TabStop = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(544, 611)
        Me.Controls.Add(Me.tabControl)
        Me.Controls.Add(Me.cmbOutputFormat)
        Me.Controls.Add(Me.btnMessage)
        Me.Controls.Add(Me.btnAccount)
        Me.Controls.Add(Me.btnConvert)
        Me.Controls.Add(Me.btnOpenFolder)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtOutput)
        Me.Controls.Add(Me.lblOutput)
        Me.Controls.Add(Me.mainStatus)
        Me.Controls.Add(Me.lblOutputFormat)
        Me.Controls.Add(Me.mainMenu)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.MainMenuStrip = Me.mainMenu
        Me.MinimumSize = New System.Drawing.Size(560, 650)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Zenvitor PDF Converter"
        Me.mainMenu.ResumeLayout(False)
        Me.mainMenu.PerformLayout()
        Me.mainStatus.ResumeLayout(False)
        Me.mainStatus.PerformLayout()
        Me.popupMenu.ResumeLayout(False)
        Me.tabControl.ResumeLayout(False)
        Me.tabpageConvertFromPdf.ResumeLayout(False)
        Me.tabpageConvertToPdf.ResumeLayout(False)
        Me.tabpageMergePDF.ResumeLayout(False)
        CType(Me.btnMessage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnAccount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFilesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenDirectoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TechnicialSupportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FeedbackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CheckForUpdatesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panelFromPdf As PDFConverter.ucDragablePanel
    Friend WithEvents lblOutputFormat As System.Windows.Forms.Label
    Friend WithEvents mainStatus As System.Windows.Forms.StatusStrip
    Friend WithEvents lblItemsCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ClearTaskToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents popupMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddFilesPopupMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFolderPopupMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ClearTaskPopupMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblOutput As System.Windows.Forms.Label
    Friend WithEvents txtOutput As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents btnOpenFolder As System.Windows.Forms.Button
    Friend WithEvents btnConvert As System.Windows.Forms.Button
    Friend WithEvents btnAccount As PDFConverter.ucImageButton
    Friend WithEvents btnMessage As PDFConverter.ucImageButton
    Friend WithEvents cmbOutputFormat As System.Windows.Forms.ComboBox
    Friend WithEvents tabControl As System.Windows.Forms.TabControl
    Friend WithEvents tabpageConvertFromPdf As System.Windows.Forms.TabPage
    Friend WithEvents tabpageConvertToPdf As System.Windows.Forms.TabPage
    Friend WithEvents panelToPdf As PDFConverter.ucDragablePanel
    Friend WithEvents tabpageMergePDF As System.Windows.Forms.TabPage
    Friend WithEvents panelMergePdf As PDFConverter.ucDragablePanel
End Class
End Namespace
