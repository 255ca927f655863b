<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ctl02Method
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optRegisterBy As System.Windows.Forms.RadioButton
    Friend WithEvents cboRegisterBy As System.Windows.Forms.ComboBox
    Friend WithEvents optRegisterNow As System.Windows.Forms.RadioButton
    Friend WithEvents txtRegBox As System.Windows.Forms.TextBox
    Friend WithEvents lblError As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optRegisterBy = New System.Windows.Forms.RadioButton()
        Me.cboRegisterBy = New System.Windows.Forms.ComboBox()
        Me.optRegisterNow = New System.Windows.Forms.RadioButton()
        Me.txtRegBox = New System.Windows.Forms.TextBox()
        Me.lblError = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(456, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "How would you like to register?"
        '
        'optRegisterBy
        '
        Me.optRegisterBy.Checked = True
        Me.optRegisterBy.Location = New System.Drawing.Point(16, 40)
        Me.optRegisterBy.Name = "optRegisterBy"
        Me.optRegisterBy.Size = New System.Drawing.Size(440, 20)
        Me.optRegisterBy.TabIndex = 1
        Me.optRegisterBy.Text = "Buy a registration key now, by:"
        '
        'cboRegisterBy
        '
        Me.cboRegisterBy.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRegisterBy.Items.AddRange(New Object() {"Web (Recommended)", "Fax", "Post"})
        Me.cboRegisterBy.Location = New System.Drawing.Point(40, 64)
        Me.cboRegisterBy.Name = "cboRegisterBy"
        Me.cboRegisterBy.Size = New System.Drawing.Size(200, 21)
        Me.cboRegisterBy.TabIndex = 2
        '
        'optRegisterNow
        '
        Me.optRegisterNow.Location = New System.Drawing.Point(16, 104)
        Me.optRegisterNow.Name = "optRegisterNow"
        Me.optRegisterNow.Size = New System.Drawing.Size(440, 20)
        Me.optRegisterNow.TabIndex = 3
        Me.optRegisterNow.Text = "I already have a registration key:"
        '
        'txtRegBox
        '
        Me.txtRegBox.Location = New System.Drawing.Point(40, 128)
        Me.txtRegBox.Name = "txtRegBox"
        Me.txtRegBox.Size = New System.Drawing.Size(300, 20)
        Me.txtRegBox.TabIndex = 4
        '
        'lblError
        '
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(8, 168)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(456, 32)
        Me.lblError.TabIndex = 5
        '
        'ctl02Method
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.txtRegBox)
        Me.Controls.Add(Me.optRegisterNow)
        Me.Controls.Add(Me.cboRegisterBy)
        Me.Controls.Add(Me.optRegisterBy)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ctl02Method"
        Me.Size = New System.Drawing.Size(472, 368)
        Me.ResumeLayout(False)

    End Sub

End Class
