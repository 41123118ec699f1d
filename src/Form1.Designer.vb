Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblOAM As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents chkEnableRecv As System.Windows.Forms.CheckBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents txtOAMFolder As System.Windows.Forms.TextBox
    Friend WithEvents btnFolderFind As System.Windows.Forms.Button
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents Button1 As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Form1))
        Me.btnExit = New System.Windows.Forms.Button
        Me.txtOAMFolder = New System.Windows.Forms.TextBox
        Me.lblOAM = New System.Windows.Forms.Label
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.btnFolderFind = New System.Windows.Forms.Button
        Me.chkEnableRecv = New System.Windows.Forms.CheckBox
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.btnApply = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.btnExit.Location = New System.Drawing.Point(288, 128)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(72, 32)
        Me.btnExit.TabIndex = 0
        Me.btnExit.Text = "Exit"
        '
        'txtOAMFolder
        '
        Me.txtOAMFolder.Location = New System.Drawing.Point(8, 72)
        Me.txtOAMFolder.Name = "txtOAMFolder"
        Me.txtOAMFolder.Size = New System.Drawing.Size(296, 20)
        Me.txtOAMFolder.TabIndex = 1
        Me.txtOAMFolder.Text = ""
        '
        'lblOAM
        '
        Me.lblOAM.Location = New System.Drawing.Point(8, 48)
        Me.lblOAM.Name = "lblOAM"
        Me.lblOAM.Size = New System.Drawing.Size(240, 16)
        Me.lblOAM.TabIndex = 2
        Me.lblOAM.Text = "Enter the directory to store the attachments"
        '
        'btnFolderFind
        '
        Me.btnFolderFind.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnFolderFind.Location = New System.Drawing.Point(304, 72)
        Me.btnFolderFind.Name = "btnFolderFind"
        Me.btnFolderFind.Size = New System.Drawing.Size(40, 24)
        Me.btnFolderFind.TabIndex = 3
        Me.btnFolderFind.Text = "..."
        '
        'chkEnableRecv
        '
        Me.chkEnableRecv.Location = New System.Drawing.Point(8, 8)
        Me.chkEnableRecv.Name = "chkEnableRecv"
        Me.chkEnableRecv.Size = New System.Drawing.Size(160, 24)
        Me.chkEnableRecv.TabIndex = 8
        Me.chkEnableRecv.Text = "Enable InBox Management"
        '
        'NotifyIcon
        '
        Me.NotifyIcon.Icon = CType(resources.GetObject("NotifyIcon.Icon"), System.Drawing.Icon)
        Me.NotifyIcon.Text = "Outlook Attachment Manager"
        Me.NotifyIcon.Visible = True
        '
        'btnApply
        '
        Me.btnApply.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.btnApply.Location = New System.Drawing.Point(128, 128)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(72, 32)
        Me.btnApply.TabIndex = 9
        Me.btnApply.Text = "Apply"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!)
        Me.Button1.Location = New System.Drawing.Point(208, 128)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 32)
        Me.Button1.TabIndex = 10
        Me.Button1.Text = "Hide"
        '
        'Form1
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.ClientSize = New System.Drawing.Size(368, 173)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnFolderFind)
        Me.Controls.Add(Me.txtOAMFolder)
        Me.Controls.Add(Me.lblOAM)
        Me.Controls.Add(Me.chkEnableRecv)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.ShowInTaskbar = False
        Me.Text = "Outlook Attachment Manager"
        Me.ResumeLayout(False)

    End Sub

End Class
