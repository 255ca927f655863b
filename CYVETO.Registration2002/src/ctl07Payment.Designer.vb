<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ctl07Payment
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
    Friend WithEvents lblPrice As System.Windows.Forms.Label
    Friend WithEvents lblPaymentType As System.Windows.Forms.Label
    Friend WithEvents cboPaymentType As System.Windows.Forms.ComboBox
    Friend WithEvents lblCardName As System.Windows.Forms.Label
    Friend WithEvents TxtCardName As System.Windows.Forms.TextBox
    Friend WithEvents lblCardNo As System.Windows.Forms.Label
    Friend WithEvents txtCardNo As System.Windows.Forms.TextBox
    Friend WithEvents lblExpiryDate As System.Windows.Forms.Label
    Friend WithEvents txtExpiryDate As System.Windows.Forms.TextBox
    Friend WithEvents lblPaymentDetails As System.Windows.Forms.Label
    Friend WithEvents txtPaymentDetails As System.Windows.Forms.TextBox
    Friend WithEvents lblComments As System.Windows.Forms.Label
    Friend WithEvents txtComments As System.Windows.Forms.TextBox
    Friend WithEvents lblError As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblPrice = New System.Windows.Forms.Label()
        Me.lblPaymentType = New System.Windows.Forms.Label()
        Me.cboPaymentType = New System.Windows.Forms.ComboBox()
        Me.lblCardName = New System.Windows.Forms.Label()
        Me.TxtCardName = New System.Windows.Forms.TextBox()
        Me.lblCardNo = New System.Windows.Forms.Label()
        Me.txtCardNo = New System.Windows.Forms.TextBox()
        Me.lblExpiryDate = New System.Windows.Forms.Label()
        Me.txtExpiryDate = New System.Windows.Forms.TextBox()
        Me.lblPaymentDetails = New System.Windows.Forms.Label()
        Me.txtPaymentDetails = New System.Windows.Forms.TextBox()
        Me.lblComments = New System.Windows.Forms.Label()
        Me.txtComments = New System.Windows.Forms.TextBox()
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
        Me.Label1.Text = "Payment"
        '
        'lblPrice
        '
        Me.lblPrice.Location = New System.Drawing.Point(8, 36)
        Me.lblPrice.Name = "lblPrice"
        Me.lblPrice.Size = New System.Drawing.Size(456, 32)
        Me.lblPrice.TabIndex = 1
        '
        'lblPaymentType
        '
        Me.lblPaymentType.Location = New System.Drawing.Point(8, 79)
        Me.lblPaymentType.Name = "lblPaymentType"
        Me.lblPaymentType.Size = New System.Drawing.Size(110, 20)
        Me.lblPaymentType.TabIndex = 2
        Me.lblPaymentType.Text = "Payment type"
        '
        'cboPaymentType
        '
        Me.cboPaymentType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPaymentType.Items.AddRange(New Object() {"Credit Card", "Cheque", "Direct Deposit"})
        Me.cboPaymentType.Location = New System.Drawing.Point(120, 76)
        Me.cboPaymentType.Name = "cboPaymentType"
        Me.cboPaymentType.Size = New System.Drawing.Size(240, 21)
        Me.cboPaymentType.TabIndex = 3
        '
        'lblCardName
        '
        Me.lblCardName.Location = New System.Drawing.Point(8, 105)
        Me.lblCardName.Name = "lblCardName"
        Me.lblCardName.Size = New System.Drawing.Size(110, 20)
        Me.lblCardName.TabIndex = 4
        Me.lblCardName.Text = "Name on card"
        '
        'TxtCardName
        '
        Me.TxtCardName.Location = New System.Drawing.Point(120, 102)
        Me.TxtCardName.Name = "TxtCardName"
        Me.TxtCardName.Size = New System.Drawing.Size(240, 20)
        Me.TxtCardName.TabIndex = 5
        '
        'lblCardNo
        '
        Me.lblCardNo.Location = New System.Drawing.Point(8, 131)
        Me.lblCardNo.Name = "lblCardNo"
        Me.lblCardNo.Size = New System.Drawing.Size(110, 20)
        Me.lblCardNo.TabIndex = 6
        Me.lblCardNo.Text = "Card number"
        '
        'txtCardNo
        '
        Me.txtCardNo.Location = New System.Drawing.Point(120, 128)
        Me.txtCardNo.Name = "txtCardNo"
        Me.txtCardNo.Size = New System.Drawing.Size(160, 20)
        Me.txtCardNo.TabIndex = 7
        '
        'lblExpiryDate
        '
        Me.lblExpiryDate.Location = New System.Drawing.Point(8, 157)
        Me.lblExpiryDate.Name = "lblExpiryDate"
        Me.lblExpiryDate.Size = New System.Drawing.Size(110, 20)
        Me.lblExpiryDate.TabIndex = 8
        Me.lblExpiryDate.Text = "Expiry (mm/yy)"
        '
        'txtExpiryDate
        '
        Me.txtExpiryDate.Location = New System.Drawing.Point(120, 154)
        Me.txtExpiryDate.Name = "txtExpiryDate"
        Me.txtExpiryDate.Size = New System.Drawing.Size(160, 20)
        Me.txtExpiryDate.TabIndex = 9
        '
        'lblPaymentDetails
        '
        Me.lblPaymentDetails.Location = New System.Drawing.Point(8, 183)
        Me.lblPaymentDetails.Name = "lblPaymentDetails"
        Me.lblPaymentDetails.Size = New System.Drawing.Size(110, 20)
        Me.lblPaymentDetails.TabIndex = 10
        Me.lblPaymentDetails.Text = "Payment details"
        '
        'txtPaymentDetails
        '
        Me.txtPaymentDetails.Location = New System.Drawing.Point(120, 180)
        Me.txtPaymentDetails.Multiline = True
        Me.txtPaymentDetails.Name = "txtPaymentDetails"
        Me.txtPaymentDetails.Size = New System.Drawing.Size(344, 40)
        Me.txtPaymentDetails.TabIndex = 11
        '
        'lblComments
        '
        Me.lblComments.Location = New System.Drawing.Point(8, 231)
        Me.lblComments.Name = "lblComments"
        Me.lblComments.Size = New System.Drawing.Size(110, 20)
        Me.lblComments.TabIndex = 12
        Me.lblComments.Text = "Comments"
        '
        'txtComments
        '
        Me.txtComments.Location = New System.Drawing.Point(120, 228)
        Me.txtComments.Multiline = True
        Me.txtComments.Name = "txtComments"
        Me.txtComments.Size = New System.Drawing.Size(344, 60)
        Me.txtComments.TabIndex = 13
        '
        'lblError
        '
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(8, 300)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(456, 40)
        Me.lblError.TabIndex = 14
        '
        'ctl07Payment
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.txtComments)
        Me.Controls.Add(Me.lblComments)
        Me.Controls.Add(Me.txtPaymentDetails)
        Me.Controls.Add(Me.lblPaymentDetails)
        Me.Controls.Add(Me.txtExpiryDate)
        Me.Controls.Add(Me.lblExpiryDate)
        Me.Controls.Add(Me.txtCardNo)
        Me.Controls.Add(Me.lblCardNo)
        Me.Controls.Add(Me.TxtCardName)
        Me.Controls.Add(Me.lblCardName)
        Me.Controls.Add(Me.cboPaymentType)
        Me.Controls.Add(Me.lblPaymentType)
        Me.Controls.Add(Me.lblPrice)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ctl07Payment"
        Me.Size = New System.Drawing.Size(472, 368)
        Me.ResumeLayout(False)

    End Sub

End Class
