Partial Class ctl00Intro
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    Friend WithEvents lblRemaining As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlEval As System.Windows.Forms.Panel
    Friend WithEvents pnlRegister As System.Windows.Forms.Panel
    Friend WithEvents ctlRegister1 As System.Windows.Forms.PictureBox
    Friend WithEvents ctlRegister2 As System.Windows.Forms.Label
    Friend WithEvents ctlRegister3 As System.Windows.Forms.Label
    Friend WithEvents ctlEval3 As System.Windows.Forms.Label
    Friend WithEvents ctlEval2 As System.Windows.Forms.Label
    Friend WithEvents ctlEval1 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlQuit As System.Windows.Forms.Panel
    Friend WithEvents ctlQuit3 As System.Windows.Forms.Label
    Friend WithEvents ctlQuit2 As System.Windows.Forms.Label
    Friend WithEvents ctlQuit1 As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblWelcome = New System.Windows.Forms.Label()
        Me.lblRemaining = New System.Windows.Forms.Label()
        Me.pnlEval = New System.Windows.Forms.Panel()
        Me.ctlEval1 = New System.Windows.Forms.PictureBox()
        Me.ctlEval2 = New System.Windows.Forms.Label()
        Me.ctlEval3 = New System.Windows.Forms.Label()
        Me.pnlRegister = New System.Windows.Forms.Panel()
        Me.ctlRegister1 = New System.Windows.Forms.PictureBox()
        Me.ctlRegister2 = New System.Windows.Forms.Label()
        Me.ctlRegister3 = New System.Windows.Forms.Label()
        Me.pnlQuit = New System.Windows.Forms.Panel()
        Me.ctlQuit1 = New System.Windows.Forms.PictureBox()
        Me.ctlQuit2 = New System.Windows.Forms.Label()
        Me.ctlQuit3 = New System.Windows.Forms.Label()
        Me.pnlEval.SuspendLayout()
        Me.pnlRegister.SuspendLayout()
        Me.pnlQuit.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(392, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Welcome"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(424, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'lblWelcome
        '
        Me.lblWelcome.Location = New System.Drawing.Point(16, 44)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(440, 32)
        Me.lblWelcome.TabIndex = 2
        '
        'lblRemaining
        '
        Me.lblRemaining.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRemaining.Location = New System.Drawing.Point(16, 80)
        Me.lblRemaining.Name = "lblRemaining"
        Me.lblRemaining.Size = New System.Drawing.Size(440, 16)
        Me.lblRemaining.TabIndex = 3
        '
        'pnlEval
        '
        Me.pnlEval.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlEval.Controls.Add(Me.ctlEval3)
        Me.pnlEval.Controls.Add(Me.ctlEval2)
        Me.pnlEval.Controls.Add(Me.ctlEval1)
        Me.pnlEval.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlEval.Location = New System.Drawing.Point(16, 104)
        Me.pnlEval.Name = "pnlEval"
        Me.pnlEval.Size = New System.Drawing.Size(440, 76)
        Me.pnlEval.TabIndex = 4
        '
        'ctlEval1
        '
        Me.ctlEval1.Location = New System.Drawing.Point(8, 8)
        Me.ctlEval1.Name = "ctlEval1"
        Me.ctlEval1.Size = New System.Drawing.Size(32, 32)
        Me.ctlEval1.TabIndex = 0
        Me.ctlEval1.TabStop = False
        '
        'ctlEval2
        '
        Me.ctlEval2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlEval2.Location = New System.Drawing.Point(48, 8)
        Me.ctlEval2.Name = "ctlEval2"
        Me.ctlEval2.Size = New System.Drawing.Size(384, 20)
        Me.ctlEval2.TabIndex = 1
        Me.ctlEval2.Text = "Continue evaluation"
        '
        'ctlEval3
        '
        Me.ctlEval3.Location = New System.Drawing.Point(48, 28)
        Me.ctlEval3.Name = "ctlEval3"
        Me.ctlEval3.Size = New System.Drawing.Size(384, 44)
        Me.ctlEval3.TabIndex = 2
        '
        'pnlRegister
        '
        Me.pnlRegister.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlRegister.Controls.Add(Me.ctlRegister3)
        Me.pnlRegister.Controls.Add(Me.ctlRegister2)
        Me.pnlRegister.Controls.Add(Me.ctlRegister1)
        Me.pnlRegister.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlRegister.Location = New System.Drawing.Point(16, 188)
        Me.pnlRegister.Name = "pnlRegister"
        Me.pnlRegister.Size = New System.Drawing.Size(440, 76)
        Me.pnlRegister.TabIndex = 5
        '
        'ctlRegister1
        '
        Me.ctlRegister1.Location = New System.Drawing.Point(8, 8)
        Me.ctlRegister1.Name = "ctlRegister1"
        Me.ctlRegister1.Size = New System.Drawing.Size(32, 32)
        Me.ctlRegister1.TabIndex = 0
        Me.ctlRegister1.TabStop = False
        '
        'ctlRegister2
        '
        Me.ctlRegister2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlRegister2.Location = New System.Drawing.Point(48, 8)
        Me.ctlRegister2.Name = "ctlRegister2"
        Me.ctlRegister2.Size = New System.Drawing.Size(384, 20)
        Me.ctlRegister2.TabIndex = 1
        Me.ctlRegister2.Text = "Register now"
        '
        'ctlRegister3
        '
        Me.ctlRegister3.Location = New System.Drawing.Point(48, 28)
        Me.ctlRegister3.Name = "ctlRegister3"
        Me.ctlRegister3.Size = New System.Drawing.Size(384, 44)
        Me.ctlRegister3.TabIndex = 2
        Me.ctlRegister3.Text = "Buy this product, or enter the unlock key that you were given."
        '
        'pnlQuit
        '
        Me.pnlQuit.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlQuit.Controls.Add(Me.ctlQuit3)
        Me.pnlQuit.Controls.Add(Me.ctlQuit2)
        Me.pnlQuit.Controls.Add(Me.ctlQuit1)
        Me.pnlQuit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.pnlQuit.Location = New System.Drawing.Point(16, 272)
        Me.pnlQuit.Name = "pnlQuit"
        Me.pnlQuit.Size = New System.Drawing.Size(440, 76)
        Me.pnlQuit.TabIndex = 6
        '
        'ctlQuit1
        '
        Me.ctlQuit1.Location = New System.Drawing.Point(8, 8)
        Me.ctlQuit1.Name = "ctlQuit1"
        Me.ctlQuit1.Size = New System.Drawing.Size(32, 32)
        Me.ctlQuit1.TabIndex = 0
        Me.ctlQuit1.TabStop = False
        '
        'ctlQuit2
        '
        Me.ctlQuit2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ctlQuit2.Location = New System.Drawing.Point(48, 8)
        Me.ctlQuit2.Name = "ctlQuit2"
        Me.ctlQuit2.Size = New System.Drawing.Size(384, 20)
        Me.ctlQuit2.TabIndex = 1
        Me.ctlQuit2.Text = "Quit"
        '
        'ctlQuit3
        '
        Me.ctlQuit3.Location = New System.Drawing.Point(48, 28)
        Me.ctlQuit3.Name = "ctlQuit3"
        Me.ctlQuit3.Size = New System.Drawing.Size(384, 44)
        Me.ctlQuit3.TabIndex = 2
        Me.ctlQuit3.Text = "Close the program now."
        '
        'ctl00Intro
        '
        Me.Controls.Add(Me.pnlQuit)
        Me.Controls.Add(Me.pnlRegister)
        Me.Controls.Add(Me.pnlEval)
        Me.Controls.Add(Me.lblRemaining)
        Me.Controls.Add(Me.lblWelcome)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ctl00Intro"
        Me.Size = New System.Drawing.Size(472, 368)
        Me.pnlEval.ResumeLayout(False)
        Me.pnlRegister.ResumeLayout(False)
        Me.pnlQuit.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
