<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ctl06Details2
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
    Friend WithEvents lblPhoneWork As System.Windows.Forms.Label
    Friend WithEvents txtPhoneWork As System.Windows.Forms.TextBox
    Friend WithEvents lblFaxWork As System.Windows.Forms.Label
    Friend WithEvents txtFaxWork As System.Windows.Forms.TextBox
    Friend WithEvents lblMobile As System.Windows.Forms.Label
    Friend WithEvents txtMobile As System.Windows.Forms.TextBox
    Friend WithEvents lblPhoneHome As System.Windows.Forms.Label
    Friend WithEvents txtPhoneHome As System.Windows.Forms.TextBox
    Friend WithEvents lblFaxHome As System.Windows.Forms.Label
    Friend WithEvents txtFaxHome As System.Windows.Forms.TextBox
    Friend WithEvents lblwww As System.Windows.Forms.Label
    Friend WithEvents txtwww As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblFindUs As System.Windows.Forms.Label
    Friend WithEvents txtFindUs As System.Windows.Forms.TextBox
    Friend WithEvents lblSearchEngine As System.Windows.Forms.Label
    Friend WithEvents txtSearchEngine As System.Windows.Forms.TextBox
    Friend WithEvents chkNoEmail As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoPost As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoFax As System.Windows.Forms.CheckBox
    Friend WithEvents lblCurrency As System.Windows.Forms.Label
    Friend WithEvents cboCurrency As System.Windows.Forms.ComboBox
    Friend WithEvents lblError As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblPhoneWork = New System.Windows.Forms.Label()
        Me.txtPhoneWork = New System.Windows.Forms.TextBox()
        Me.lblFaxWork = New System.Windows.Forms.Label()
        Me.txtFaxWork = New System.Windows.Forms.TextBox()
        Me.lblMobile = New System.Windows.Forms.Label()
        Me.txtMobile = New System.Windows.Forms.TextBox()
        Me.lblPhoneHome = New System.Windows.Forms.Label()
        Me.txtPhoneHome = New System.Windows.Forms.TextBox()
        Me.lblFaxHome = New System.Windows.Forms.Label()
        Me.txtFaxHome = New System.Windows.Forms.TextBox()
        Me.lblwww = New System.Windows.Forms.Label()
        Me.txtwww = New System.Windows.Forms.TextBox()
        Me.lblEmail = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.lblFindUs = New System.Windows.Forms.Label()
        Me.txtFindUs = New System.Windows.Forms.TextBox()
        Me.lblSearchEngine = New System.Windows.Forms.Label()
        Me.txtSearchEngine = New System.Windows.Forms.TextBox()
        Me.chkNoEmail = New System.Windows.Forms.CheckBox()
        Me.chkNoPost = New System.Windows.Forms.CheckBox()
        Me.chkNoFax = New System.Windows.Forms.CheckBox()
        Me.lblCurrency = New System.Windows.Forms.Label()
        Me.cboCurrency = New System.Windows.Forms.ComboBox()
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
        Me.Label1.Text = "How can we reach you?"
        '
        'lblPhoneWork
        '
        Me.lblPhoneWork.Location = New System.Drawing.Point(8, 39)
        Me.lblPhoneWork.Name = "lblPhoneWork"
        Me.lblPhoneWork.Size = New System.Drawing.Size(96, 20)
        Me.lblPhoneWork.TabIndex = 1
        Me.lblPhoneWork.Text = "Phone (work)"
        '
        'txtPhoneWork
        '
        Me.txtPhoneWork.Location = New System.Drawing.Point(106, 36)
        Me.txtPhoneWork.Name = "txtPhoneWork"
        Me.txtPhoneWork.Size = New System.Drawing.Size(120, 20)
        Me.txtPhoneWork.TabIndex = 2
        '
        'lblFaxWork
        '
        Me.lblFaxWork.Location = New System.Drawing.Point(8, 65)
        Me.lblFaxWork.Name = "lblFaxWork"
        Me.lblFaxWork.Size = New System.Drawing.Size(96, 20)
        Me.lblFaxWork.TabIndex = 3
        Me.lblFaxWork.Text = "Fax (work)"
        '
        'txtFaxWork
        '
        Me.txtFaxWork.Location = New System.Drawing.Point(106, 62)
        Me.txtFaxWork.Name = "txtFaxWork"
        Me.txtFaxWork.Size = New System.Drawing.Size(120, 20)
        Me.txtFaxWork.TabIndex = 4
        '
        'lblMobile
        '
        Me.lblMobile.Location = New System.Drawing.Point(8, 91)
        Me.lblMobile.Name = "lblMobile"
        Me.lblMobile.Size = New System.Drawing.Size(96, 20)
        Me.lblMobile.TabIndex = 5
        Me.lblMobile.Text = "Mobile"
        '
        'txtMobile
        '
        Me.txtMobile.Location = New System.Drawing.Point(106, 88)
        Me.txtMobile.Name = "txtMobile"
        Me.txtMobile.Size = New System.Drawing.Size(120, 20)
        Me.txtMobile.TabIndex = 6
        '
        'lblPhoneHome
        '
        Me.lblPhoneHome.Location = New System.Drawing.Point(236, 39)
        Me.lblPhoneHome.Name = "lblPhoneHome"
        Me.lblPhoneHome.Size = New System.Drawing.Size(96, 20)
        Me.lblPhoneHome.TabIndex = 7
        Me.lblPhoneHome.Text = "Phone (home)"
        '
        'txtPhoneHome
        '
        Me.txtPhoneHome.Location = New System.Drawing.Point(334, 36)
        Me.txtPhoneHome.Name = "txtPhoneHome"
        Me.txtPhoneHome.Size = New System.Drawing.Size(130, 20)
        Me.txtPhoneHome.TabIndex = 8
        '
        'lblFaxHome
        '
        Me.lblFaxHome.Location = New System.Drawing.Point(236, 65)
        Me.lblFaxHome.Name = "lblFaxHome"
        Me.lblFaxHome.Size = New System.Drawing.Size(96, 20)
        Me.lblFaxHome.TabIndex = 9
        Me.lblFaxHome.Text = "Fax (home)"
        '
        'txtFaxHome
        '
        Me.txtFaxHome.Location = New System.Drawing.Point(334, 62)
        Me.txtFaxHome.Name = "txtFaxHome"
        Me.txtFaxHome.Size = New System.Drawing.Size(130, 20)
        Me.txtFaxHome.TabIndex = 10
        '
        'lblwww
        '
        Me.lblwww.Location = New System.Drawing.Point(236, 91)
        Me.lblwww.Name = "lblwww"
        Me.lblwww.Size = New System.Drawing.Size(96, 20)
        Me.lblwww.TabIndex = 11
        Me.lblwww.Text = "Web site"
        '
        'txtwww
        '
        Me.txtwww.Location = New System.Drawing.Point(334, 88)
        Me.txtwww.Name = "txtwww"
        Me.txtwww.Size = New System.Drawing.Size(130, 20)
        Me.txtwww.TabIndex = 12
        '
        'lblEmail
        '
        Me.lblEmail.Location = New System.Drawing.Point(8, 117)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(96, 20)
        Me.lblEmail.TabIndex = 13
        Me.lblEmail.Text = "Email *"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(106, 114)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(358, 20)
        Me.txtEmail.TabIndex = 14
        '
        'lblFindUs
        '
        Me.lblFindUs.Location = New System.Drawing.Point(8, 143)
        Me.lblFindUs.Name = "lblFindUs"
        Me.lblFindUs.Size = New System.Drawing.Size(96, 20)
        Me.lblFindUs.TabIndex = 15
        Me.lblFindUs.Text = "Found us by"
        '
        'txtFindUs
        '
        Me.txtFindUs.Location = New System.Drawing.Point(106, 140)
        Me.txtFindUs.Name = "txtFindUs"
        Me.txtFindUs.Size = New System.Drawing.Size(120, 20)
        Me.txtFindUs.TabIndex = 16
        '
        'lblSearchEngine
        '
        Me.lblSearchEngine.Location = New System.Drawing.Point(236, 143)
        Me.lblSearchEngine.Name = "lblSearchEngine"
        Me.lblSearchEngine.Size = New System.Drawing.Size(96, 20)
        Me.lblSearchEngine.TabIndex = 17
        Me.lblSearchEngine.Text = "Search engine"
        '
        'txtSearchEngine
        '
        Me.txtSearchEngine.Location = New System.Drawing.Point(334, 140)
        Me.txtSearchEngine.Name = "txtSearchEngine"
        Me.txtSearchEngine.Size = New System.Drawing.Size(130, 20)
        Me.txtSearchEngine.TabIndex = 18
        '
        'chkNoEmail
        '
        Me.chkNoEmail.Location = New System.Drawing.Point(8, 172)
        Me.chkNoEmail.Name = "chkNoEmail"
        Me.chkNoEmail.Size = New System.Drawing.Size(456, 20)
        Me.chkNoEmail.TabIndex = 19
        Me.chkNoEmail.Text = "Do not send me news by email"
        '
        'chkNoPost
        '
        Me.chkNoPost.Location = New System.Drawing.Point(8, 194)
        Me.chkNoPost.Name = "chkNoPost"
        Me.chkNoPost.Size = New System.Drawing.Size(456, 20)
        Me.chkNoPost.TabIndex = 20
        Me.chkNoPost.Text = "Do not send me news by post"
        '
        'chkNoFax
        '
        Me.chkNoFax.Location = New System.Drawing.Point(8, 216)
        Me.chkNoFax.Name = "chkNoFax"
        Me.chkNoFax.Size = New System.Drawing.Size(456, 20)
        Me.chkNoFax.TabIndex = 21
        Me.chkNoFax.Text = "Do not send me news by fax"
        '
        'lblCurrency
        '
        Me.lblCurrency.Location = New System.Drawing.Point(8, 251)
        Me.lblCurrency.Name = "lblCurrency"
        Me.lblCurrency.Size = New System.Drawing.Size(96, 20)
        Me.lblCurrency.TabIndex = 22
        Me.lblCurrency.Text = "Currency"
        '
        'cboCurrency
        '
        Me.cboCurrency.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCurrency.Items.AddRange(New Object() {"AUD", "USD"})
        Me.cboCurrency.Location = New System.Drawing.Point(106, 248)
        Me.cboCurrency.Name = "cboCurrency"
        Me.cboCurrency.Size = New System.Drawing.Size(120, 21)
        Me.cboCurrency.TabIndex = 23
        '
        'lblError
        '
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(8, 284)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(456, 40)
        Me.lblError.TabIndex = 24
        '
        'ctl06Details2
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.cboCurrency)
        Me.Controls.Add(Me.lblCurrency)
        Me.Controls.Add(Me.chkNoFax)
        Me.Controls.Add(Me.chkNoPost)
        Me.Controls.Add(Me.chkNoEmail)
        Me.Controls.Add(Me.txtSearchEngine)
        Me.Controls.Add(Me.lblSearchEngine)
        Me.Controls.Add(Me.txtFindUs)
        Me.Controls.Add(Me.lblFindUs)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.txtwww)
        Me.Controls.Add(Me.lblwww)
        Me.Controls.Add(Me.txtFaxHome)
        Me.Controls.Add(Me.lblFaxHome)
        Me.Controls.Add(Me.txtPhoneHome)
        Me.Controls.Add(Me.lblPhoneHome)
        Me.Controls.Add(Me.txtMobile)
        Me.Controls.Add(Me.lblMobile)
        Me.Controls.Add(Me.txtFaxWork)
        Me.Controls.Add(Me.lblFaxWork)
        Me.Controls.Add(Me.txtPhoneWork)
        Me.Controls.Add(Me.lblPhoneWork)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ctl06Details2"
        Me.Size = New System.Drawing.Size(472, 368)
        Me.ResumeLayout(False)

    End Sub

End Class
