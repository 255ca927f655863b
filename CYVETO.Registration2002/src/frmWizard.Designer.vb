Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lklPrivacy As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdAccept As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdPrevious As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblUnregester As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lklPrivacy = New System.Windows.Forms.LinkLabel()
        Me.cmdAccept = New System.Windows.Forms.Button()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cmdPrevious = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lblUnregester = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.SteelBlue
        Me.PictureBox2.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(600, 76)
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'lblVersion
        '
        Me.lblVersion.ForeColor = System.Drawing.Color.White
        Me.lblVersion.Location = New System.Drawing.Point(520, 52)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(72, 16)
        Me.lblVersion.TabIndex = 9
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.PictureBox1.Location = New System.Drawing.Point(0, 76)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(119, 368)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'lklPrivacy
        '
        Me.lklPrivacy.Location = New System.Drawing.Point(8, 420)
        Me.lklPrivacy.Name = "lklPrivacy"
        Me.lklPrivacy.Size = New System.Drawing.Size(104, 16)
        Me.lklPrivacy.TabIndex = 8
        Me.lklPrivacy.TabStop = True
        Me.lklPrivacy.Text = "Privacy policy"
        '
        'lblUnregester
        '
        Me.lblUnregester.Location = New System.Drawing.Point(0, 452)
        Me.lblUnregester.Name = "lblUnregester"
        Me.lblUnregester.Size = New System.Drawing.Size(16, 16)
        Me.lblUnregester.TabIndex = 7
        '
        'cmdPrevious
        '
        Me.cmdPrevious.Location = New System.Drawing.Point(192, 452)
        Me.cmdPrevious.Name = "cmdPrevious"
        Me.cmdPrevious.Size = New System.Drawing.Size(96, 24)
        Me.cmdPrevious.TabIndex = 3
        Me.cmdPrevious.Text = "< Previous"
        '
        'cmdNext
        '
        Me.cmdNext.Location = New System.Drawing.Point(296, 452)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(96, 24)
        Me.cmdNext.TabIndex = 4
        Me.cmdNext.Text = "Next >"
        '
        'cmdAccept
        '
        Me.cmdAccept.Location = New System.Drawing.Point(400, 452)
        Me.cmdAccept.Name = "cmdAccept"
        Me.cmdAccept.Size = New System.Drawing.Size(96, 24)
        Me.cmdAccept.TabIndex = 5
        Me.cmdAccept.Text = "I Agree"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(504, 452)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(88, 24)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "Cancel"
        '
        'frmWizard
        '
        Me.ClientSize = New System.Drawing.Size(600, 484)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lklPrivacy)
        Me.Controls.Add(Me.lblUnregester)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdAccept)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdPrevious)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PictureBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWizard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Registration"
        Me.ResumeLayout(False)

    End Sub

End Class
