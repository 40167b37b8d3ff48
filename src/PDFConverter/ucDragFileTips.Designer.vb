Namespace PDFConverter
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDragFileTips
  Inherits System.Windows.Forms.UserControl

  'UserControl overrides dispose to clean up the component list.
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
    Me.lblTitle = New System.Windows.Forms.Label()
    Me.btnAddFiles = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'lblTitle
    '
    Me.lblTitle.AllowDrop = True
    Me.lblTitle.Anchor = System.Windows.Forms.AnchorStyles.Bottom
    Me.lblTitle.AutoEllipsis = True
    Me.lblTitle.AutoSize = True
    Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 22.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
    Me.lblTitle.ForeColor = System.Drawing.Color.Silver
    Me.lblTitle.Location = New System.Drawing.Point(110, 375)
    Me.lblTitle.Name = "lblTitle"
    Me.lblTitle.Size = New System.Drawing.Size(207, 36)
    Me.lblTitle.TabIndex = 0
    Me.lblTitle.Text = "Drag files here"
    '
    'btnAddFiles
    '
    Me.btnAddFiles.AutoSize = True
    Me.btnAddFiles.Location = New System.Drawing.Point(174, 425)
    Me.btnAddFiles.Name = "btnAddFiles"
    Me.btnAddFiles.Size = New System.Drawing.Size(75, 23)
    Me.btnAddFiles.TabIndex = 2
    Me.btnAddFiles.Text = "Add files..."
    Me.btnAddFiles.UseVisualStyleBackColor = True
    '
    'ucDragFileTips
    '
    Me.AllowDrop = True
    Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
    Me.Controls.Add(Me.btnAddFiles)
    Me.Controls.Add(Me.lblTitle)
    Me.DoubleBuffered = True
    Me.Name = "ucDragFileTips"
    Me.Size = New System.Drawing.Size(450, 568)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents lblTitle As System.Windows.Forms.Label
  Friend WithEvents btnAddFiles As System.Windows.Forms.Button

End Class
End Namespace
