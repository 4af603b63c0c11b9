<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInstall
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInstall))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkDownload = New System.Windows.Forms.CheckBox()
        Me.cmdDownload = New System.Windows.Forms.Button()
        Me.cmdInstall = New System.Windows.Forms.Button()
        Me.chkInstall = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdPrepareInstall = New System.Windows.Forms.Button()
        Me.chkPrepareInstall = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmdSetPassword = New System.Windows.Forms.Button()
        Me.chkSetPassword = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PictureBoxWait = New System.Windows.Forms.PictureBox()
        Me.TimerRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.lblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.PictureBoxWait, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(15, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "1 -"
        '
        'chkDownload
        '
        Me.chkDownload.AutoSize = True
        Me.chkDownload.Location = New System.Drawing.Point(51, 17)
        Me.chkDownload.Name = "chkDownload"
        Me.chkDownload.Size = New System.Drawing.Size(74, 17)
        Me.chkDownload.TabIndex = 2
        Me.chkDownload.Text = "Download"
        Me.chkDownload.UseVisualStyleBackColor = True
        '
        'cmdDownload
        '
        Me.cmdDownload.Location = New System.Drawing.Point(166, 12)
        Me.cmdDownload.Name = "cmdDownload"
        Me.cmdDownload.Size = New System.Drawing.Size(40, 23)
        Me.cmdDownload.TabIndex = 3
        Me.cmdDownload.Text = "Go"
        Me.cmdDownload.UseVisualStyleBackColor = True
        '
        'cmdInstall
        '
        Me.cmdInstall.Enabled = False
        Me.cmdInstall.Location = New System.Drawing.Point(166, 70)
        Me.cmdInstall.Name = "cmdInstall"
        Me.cmdInstall.Size = New System.Drawing.Size(40, 23)
        Me.cmdInstall.TabIndex = 7
        Me.cmdInstall.Text = "Go"
        Me.cmdInstall.UseVisualStyleBackColor = True
        '
        'chkInstall
        '
        Me.chkInstall.AutoSize = True
        Me.chkInstall.Location = New System.Drawing.Point(51, 75)
        Me.chkInstall.Name = "chkInstall"
        Me.chkInstall.Size = New System.Drawing.Size(53, 17)
        Me.chkInstall.TabIndex = 6
        Me.chkInstall.Text = "Install"
        Me.chkInstall.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(15, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 20)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "3 -"
        '
        'cmdPrepareInstall
        '
        Me.cmdPrepareInstall.Enabled = False
        Me.cmdPrepareInstall.Location = New System.Drawing.Point(166, 41)
        Me.cmdPrepareInstall.Name = "cmdPrepareInstall"
        Me.cmdPrepareInstall.Size = New System.Drawing.Size(40, 23)
        Me.cmdPrepareInstall.TabIndex = 15
        Me.cmdPrepareInstall.Text = "Go"
        Me.cmdPrepareInstall.UseVisualStyleBackColor = True
        '
        'chkPrepareInstall
        '
        Me.chkPrepareInstall.AutoSize = True
        Me.chkPrepareInstall.Location = New System.Drawing.Point(51, 46)
        Me.chkPrepareInstall.Name = "chkPrepareInstall"
        Me.chkPrepareInstall.Size = New System.Drawing.Size(93, 17)
        Me.chkPrepareInstall.TabIndex = 14
        Me.chkPrepareInstall.Text = "Prepare Install"
        Me.chkPrepareInstall.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(15, 41)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(30, 20)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "2 -"
        '
        'cmdSetPassword
        '
        Me.cmdSetPassword.Enabled = False
        Me.cmdSetPassword.Location = New System.Drawing.Point(166, 99)
        Me.cmdSetPassword.Name = "cmdSetPassword"
        Me.cmdSetPassword.Size = New System.Drawing.Size(40, 23)
        Me.cmdSetPassword.TabIndex = 11
        Me.cmdSetPassword.Text = "Go"
        Me.cmdSetPassword.UseVisualStyleBackColor = True
        '
        'chkSetPassword
        '
        Me.chkSetPassword.AutoSize = True
        Me.chkSetPassword.Location = New System.Drawing.Point(51, 104)
        Me.chkSetPassword.Name = "chkSetPassword"
        Me.chkSetPassword.Size = New System.Drawing.Size(91, 17)
        Me.chkSetPassword.TabIndex = 10
        Me.chkSetPassword.Text = "Set Password"
        Me.chkSetPassword.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(15, 99)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(30, 20)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "4 -"
        '
        'PictureBoxWait
        '
        Me.PictureBoxWait.Image = My.Resources.Resources.HourGlass
        Me.PictureBoxWait.Location = New System.Drawing.Point(120, 65)
        Me.PictureBoxWait.Name = "PictureBoxWait"
        Me.PictureBoxWait.Size = New System.Drawing.Size(40, 33)
        Me.PictureBoxWait.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxWait.TabIndex = 16
        Me.PictureBoxWait.TabStop = False
        Me.PictureBoxWait.Visible = False
        '
        'TimerRefresh
        '
        Me.TimerRefresh.Enabled = True
        Me.TimerRefresh.Interval = 1000
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ProgressBar1, Me.lblStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 135)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(228, 22)
        Me.StatusStrip1.TabIndex = 17
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(42, 17)
        Me.ToolStripStatusLabel1.Text = "Status:"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(100, 16)
        Me.ProgressBar1.Visible = False
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(24, 17)
        Me.lblStatus.Text = "NA"
        '
        'frmInstall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(228, 157)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.PictureBoxWait)
        Me.Controls.Add(Me.cmdPrepareInstall)
        Me.Controls.Add(Me.chkPrepareInstall)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmdSetPassword)
        Me.Controls.Add(Me.chkSetPassword)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cmdInstall)
        Me.Controls.Add(Me.chkInstall)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmdDownload)
        Me.Controls.Add(Me.chkDownload)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInstall"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Install"
        CType(Me.PictureBoxWait, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents chkDownload As CheckBox
    Friend WithEvents cmdDownload As Button
    Friend WithEvents cmdInstall As Button
    Friend WithEvents chkInstall As CheckBox
    Friend WithEvents Label4 As Label
    Friend WithEvents cmdPrepareInstall As Button
    Friend WithEvents chkPrepareInstall As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents cmdSetPassword As Button
    Friend WithEvents chkSetPassword As CheckBox
    Friend WithEvents Label8 As Label
    Friend WithEvents PictureBoxWait As PictureBox
    Friend WithEvents TimerRefresh As Timer
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents ProgressBar1 As ToolStripProgressBar
    Friend WithEvents lblStatus As ToolStripStatusLabel
End Class
