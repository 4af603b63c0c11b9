<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdmin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdmin))
        Me.txtID = New System.Windows.Forms.TextBox()
        Me.cmdIdSave = New System.Windows.Forms.Button()
        Me.GroupBoxID = New System.Windows.Forms.GroupBox()
        Me.cmdIdRead = New System.Windows.Forms.Button()
        Me.GroupBoxPassword = New System.Windows.Forms.GroupBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.cmdPasswordSave = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.GroupBoxLocation = New System.Windows.Forms.GroupBox()
        Me.txtLocation = New System.Windows.Forms.TextBox()
        Me.GroupBoxInstall = New System.Windows.Forms.GroupBox()
        Me.cmdRustDesk = New System.Windows.Forms.Button()
        Me.cmdRustDeskAuto = New System.Windows.Forms.Button()
        Me.cmdAnyDesk = New System.Windows.Forms.Button()
        Me.GroupBoxID.SuspendLayout()
        Me.GroupBoxPassword.SuspendLayout()
        Me.GroupBoxLocation.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtID
        '
        Me.txtID.Location = New System.Drawing.Point(17, 24)
        Me.txtID.Name = "txtID"
        Me.txtID.Size = New System.Drawing.Size(212, 20)
        Me.txtID.TabIndex = 1
        '
        'cmdIdSave
        '
        Me.cmdIdSave.Enabled = False
        Me.cmdIdSave.Location = New System.Drawing.Point(154, 60)
        Me.cmdIdSave.Name = "cmdIdSave"
        Me.cmdIdSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdIdSave.TabIndex = 2
        Me.cmdIdSave.Text = "Save"
        Me.cmdIdSave.UseVisualStyleBackColor = True
        '
        'GroupBoxID
        '
        Me.GroupBoxID.Controls.Add(Me.cmdIdRead)
        Me.GroupBoxID.Controls.Add(Me.txtID)
        Me.GroupBoxID.Controls.Add(Me.cmdIdSave)
        Me.GroupBoxID.Location = New System.Drawing.Point(13, 72)
        Me.GroupBoxID.Name = "GroupBoxID"
        Me.GroupBoxID.Size = New System.Drawing.Size(242, 101)
        Me.GroupBoxID.TabIndex = 6
        Me.GroupBoxID.TabStop = False
        Me.GroupBoxID.Text = "Site ID"
        '
        'cmdIdRead
        '
        Me.cmdIdRead.Enabled = False
        Me.cmdIdRead.Location = New System.Drawing.Point(73, 60)
        Me.cmdIdRead.Name = "cmdIdRead"
        Me.cmdIdRead.Size = New System.Drawing.Size(75, 23)
        Me.cmdIdRead.TabIndex = 3
        Me.cmdIdRead.Text = "Read"
        Me.cmdIdRead.UseVisualStyleBackColor = True
        '
        'GroupBoxPassword
        '
        Me.GroupBoxPassword.Controls.Add(Me.txtPassword)
        Me.GroupBoxPassword.Controls.Add(Me.cmdPasswordSave)
        Me.GroupBoxPassword.Location = New System.Drawing.Point(271, 72)
        Me.GroupBoxPassword.Name = "GroupBoxPassword"
        Me.GroupBoxPassword.Size = New System.Drawing.Size(242, 101)
        Me.GroupBoxPassword.TabIndex = 7
        Me.GroupBoxPassword.TabStop = False
        Me.GroupBoxPassword.Text = "Password"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(17, 24)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(212, 20)
        Me.txtPassword.TabIndex = 1
        '
        'cmdPasswordSave
        '
        Me.cmdPasswordSave.Enabled = False
        Me.cmdPasswordSave.Location = New System.Drawing.Point(154, 60)
        Me.cmdPasswordSave.Name = "cmdPasswordSave"
        Me.cmdPasswordSave.Size = New System.Drawing.Size(75, 23)
        Me.cmdPasswordSave.TabIndex = 2
        Me.cmdPasswordSave.Text = "Save"
        Me.cmdPasswordSave.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 303)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(525, 22)
        Me.StatusStrip1.TabIndex = 9
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'GroupBoxLocation
        '
        Me.GroupBoxLocation.Controls.Add(Me.txtLocation)
        Me.GroupBoxLocation.Location = New System.Drawing.Point(12, 12)
        Me.GroupBoxLocation.Name = "GroupBoxLocation"
        Me.GroupBoxLocation.Size = New System.Drawing.Size(500, 52)
        Me.GroupBoxLocation.TabIndex = 9
        Me.GroupBoxLocation.TabStop = False
        Me.GroupBoxLocation.Text = "RustDesk Location"
        '
        'txtLocation
        '
        Me.txtLocation.Location = New System.Drawing.Point(18, 19)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.Size = New System.Drawing.Size(470, 20)
        Me.txtLocation.TabIndex = 0
        '
        'GroupBoxInstall
        '
        Me.GroupBoxInstall.Controls.Add(Me.cmdRustDesk)
        Me.GroupBoxInstall.Controls.Add(Me.cmdRustDeskAuto)
        Me.GroupBoxInstall.Controls.Add(Me.cmdAnyDesk)
        Me.GroupBoxInstall.Location = New System.Drawing.Point(13, 182)
        Me.GroupBoxInstall.Name = "GroupBoxInstall"
        Me.GroupBoxInstall.Size = New System.Drawing.Size(500, 111)
        Me.GroupBoxInstall.TabIndex = 8
        Me.GroupBoxInstall.TabStop = False
        Me.GroupBoxInstall.Text = "Install"
        '
        'cmdRustDesk
        '
        Me.cmdRustDesk.Location = New System.Drawing.Point(17, 40)
        Me.cmdRustDesk.Name = "cmdRustDesk"
        Me.cmdRustDesk.Size = New System.Drawing.Size(150, 30)
        Me.cmdRustDesk.TabIndex = 0
        Me.cmdRustDesk.Text = "RustDesk"
        Me.cmdRustDesk.UseVisualStyleBackColor = True
        '
        'cmdRustDeskAuto
        '
        Me.cmdRustDeskAuto.Location = New System.Drawing.Point(175, 40)
        Me.cmdRustDeskAuto.Name = "cmdRustDeskAuto"
        Me.cmdRustDeskAuto.Size = New System.Drawing.Size(150, 30)
        Me.cmdRustDeskAuto.TabIndex = 1
        Me.cmdRustDeskAuto.Text = "RustDesk Automatic"
        Me.cmdRustDeskAuto.UseVisualStyleBackColor = True
        '
        'cmdAnyDesk
        '
        Me.cmdAnyDesk.Location = New System.Drawing.Point(333, 40)
        Me.cmdAnyDesk.Name = "cmdAnyDesk"
        Me.cmdAnyDesk.Size = New System.Drawing.Size(150, 30)
        Me.cmdAnyDesk.TabIndex = 2
        Me.cmdAnyDesk.Text = "AnyDesk"
        Me.cmdAnyDesk.UseVisualStyleBackColor = True
        '
        'frmAdmin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(525, 325)
        Me.Controls.Add(Me.GroupBoxLocation)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.GroupBoxInstall)
        Me.Controls.Add(Me.GroupBoxPassword)
        Me.Controls.Add(Me.GroupBoxID)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAdmin"
        Me.Text = "Admin"
        Me.GroupBoxID.ResumeLayout(False)
        Me.GroupBoxID.PerformLayout()
        Me.GroupBoxPassword.ResumeLayout(False)
        Me.GroupBoxPassword.PerformLayout()
        Me.GroupBoxLocation.ResumeLayout(False)
        Me.GroupBoxLocation.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Friend WithEvents txtID As TextBox
    Friend WithEvents cmdIdSave As Button
    Friend WithEvents GroupBoxID As GroupBox
    Friend WithEvents cmdIdRead As Button
    Friend WithEvents GroupBoxPassword As GroupBox
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents cmdPasswordSave As Button
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents GroupBoxLocation As GroupBox
    Friend WithEvents txtLocation As TextBox
    Friend WithEvents GroupBoxInstall As GroupBox
    Friend WithEvents cmdRustDesk As Button
    Friend WithEvents cmdRustDeskAuto As Button
    Friend WithEvents cmdAnyDesk As Button
End Class
