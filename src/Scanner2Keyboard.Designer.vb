<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Scanner2Keyboard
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Scanner2Keyboard))
    Me.lbLog = New System.Windows.Forms.ListBox()
    Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
    Me.PictureBox1 = New System.Windows.Forms.PictureBox()
    Me.lblVersion = New System.Windows.Forms.Label()
    Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
    Me.cmsNotification = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.tsmiShowHide = New System.Windows.Forms.ToolStripMenuItem()
    Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
    Me.tsmiQuit = New System.Windows.Forms.ToolStripMenuItem()
    Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
    Me.lblScanCount = New System.Windows.Forms.Label()
    Me.TableLayoutPanel1.SuspendLayout()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.cmsNotification.SuspendLayout()
    Me.TableLayoutPanel2.SuspendLayout()
    Me.SuspendLayout()
    '
    'lbLog
    '
    Me.TableLayoutPanel1.SetColumnSpan(Me.lbLog, 2)
    Me.lbLog.Dock = System.Windows.Forms.DockStyle.Fill
    Me.lbLog.FormattingEnabled = True
    Me.lbLog.Location = New System.Drawing.Point(3, 3)
    Me.lbLog.Name = "lbLog"
    Me.lbLog.Size = New System.Drawing.Size(611, 252)
    Me.lbLog.TabIndex = 0
    '
    'TableLayoutPanel1
    '
    Me.TableLayoutPanel1.BackColor = System.Drawing.SystemColors.Desktop
    Me.TableLayoutPanel1.ColumnCount = 2
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
    Me.TableLayoutPanel1.Controls.Add(Me.lbLog, 0, 0)
    Me.TableLayoutPanel1.Controls.Add(Me.PictureBox1, 1, 1)
    Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
    Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
    Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
    Me.TableLayoutPanel1.RowCount = 2
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
    Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle())
    Me.TableLayoutPanel1.Size = New System.Drawing.Size(617, 295)
    Me.TableLayoutPanel1.TabIndex = 1
    '
    'PictureBox1
    '
    Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.PictureBox1.Image = Global.Scanner_2_Keyboard.My.Resources.Resources.Powered_by_J2_software
    Me.PictureBox1.Location = New System.Drawing.Point(452, 261)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(162, 31)
    Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
    Me.PictureBox1.TabIndex = 1
    Me.PictureBox1.TabStop = False
    '
    'lblVersion
    '
    Me.lblVersion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.lblVersion.AutoSize = True
    Me.lblVersion.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblVersion.Location = New System.Drawing.Point(3, 24)
    Me.lblVersion.Name = "lblVersion"
    Me.lblVersion.Size = New System.Drawing.Size(39, 13)
    Me.lblVersion.TabIndex = 2
    Me.lblVersion.Text = "Label1"
    '
    'NotifyIcon1
    '
    Me.NotifyIcon1.BalloonTipIcon = System.Windows.Forms.ToolTipIcon.Info
    Me.NotifyIcon1.BalloonTipText = "Keyboard - 2 - Scanner" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "© NORVORA Software"
    Me.NotifyIcon1.ContextMenuStrip = Me.cmsNotification
    Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
    Me.NotifyIcon1.Text = "Keyboard - 2 - Scanner"
    Me.NotifyIcon1.Visible = True
    '
    'cmsNotification
    '
    Me.cmsNotification.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiShowHide, Me.ToolStripMenuItem1, Me.tsmiQuit})
    Me.cmsNotification.Name = "cmsNotification"
    Me.cmsNotification.Size = New System.Drawing.Size(140, 54)
    '
    'tsmiShowHide
    '
    Me.tsmiShowHide.Name = "tsmiShowHide"
    Me.tsmiShowHide.Size = New System.Drawing.Size(139, 22)
    Me.tsmiShowHide.Text = "Show / Hide"
    '
    'ToolStripMenuItem1
    '
    Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
    Me.ToolStripMenuItem1.Size = New System.Drawing.Size(136, 6)
    '
    'tsmiQuit
    '
    Me.tsmiQuit.Name = "tsmiQuit"
    Me.tsmiQuit.Size = New System.Drawing.Size(139, 22)
    Me.tsmiQuit.Text = "&Quit"
    '
    'TableLayoutPanel2
    '
    Me.TableLayoutPanel2.AutoSize = True
    Me.TableLayoutPanel2.ColumnCount = 1
    Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel2.Controls.Add(Me.lblVersion, 0, 1)
    Me.TableLayoutPanel2.Controls.Add(Me.lblScanCount, 0, 0)
    Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
    Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 258)
    Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
    Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
    Me.TableLayoutPanel2.RowCount = 2
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
    Me.TableLayoutPanel2.Size = New System.Drawing.Size(449, 37)
    Me.TableLayoutPanel2.TabIndex = 3
    '
    'lblScanCount
    '
    Me.lblScanCount.AutoSize = True
    Me.lblScanCount.Location = New System.Drawing.Point(3, 0)
    Me.lblScanCount.Name = "lblScanCount"
    Me.lblScanCount.Size = New System.Drawing.Size(0, 13)
    Me.lblScanCount.TabIndex = 3
    '
    'Scanner2Keyboard
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(617, 295)
    Me.Controls.Add(Me.TableLayoutPanel1)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "Scanner2Keyboard"
    Me.Text = "Scanner - 2 - Keyboard"
    Me.TableLayoutPanel1.ResumeLayout(False)
    Me.TableLayoutPanel1.PerformLayout()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.cmsNotification.ResumeLayout(False)
    Me.TableLayoutPanel2.ResumeLayout(False)
    Me.TableLayoutPanel2.PerformLayout()
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents lbLog As System.Windows.Forms.ListBox
  Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
  Friend WithEvents cmsNotification As System.Windows.Forms.ContextMenuStrip
  Friend WithEvents tsmiShowHide As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents tsmiQuit As System.Windows.Forms.ToolStripMenuItem
  Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents lblVersion As System.Windows.Forms.Label
  Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
  Friend WithEvents lblScanCount As System.Windows.Forms.Label
End Class
