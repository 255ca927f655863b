<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ctl05Details1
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
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents lblCompanyName As System.Windows.Forms.Label
    Friend WithEvents txtCompanyName As System.Windows.Forms.TextBox
    Friend WithEvents lblIndustry As System.Windows.Forms.Label
    Friend WithEvents txtIndustry As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents lblPosition As System.Windows.Forms.Label
    Friend WithEvents txtPosition As System.Windows.Forms.TextBox
    Friend WithEvents lblReEnter As System.Windows.Forms.Label
    Friend WithEvents txtReEnter As System.Windows.Forms.TextBox
    Friend WithEvents lblStreetAddress As System.Windows.Forms.Label
    Friend WithEvents lblPostalAddress As System.Windows.Forms.Label
    Friend WithEvents lblStreet As System.Windows.Forms.Label
    Friend WithEvents txtStreet As System.Windows.Forms.TextBox
    Friend WithEvents lblSuburb As System.Windows.Forms.Label
    Friend WithEvents txtSuburb As System.Windows.Forms.TextBox
    Friend WithEvents lblState As System.Windows.Forms.Label
    Friend WithEvents txtState As System.Windows.Forms.TextBox
    Friend WithEvents lblPostCode As System.Windows.Forms.Label
    Friend WithEvents txtPostCode As System.Windows.Forms.TextBox
    Friend WithEvents lblCountry As System.Windows.Forms.Label
    Friend WithEvents txtCountry As System.Windows.Forms.TextBox
    Friend WithEvents txtStreet2 As System.Windows.Forms.TextBox
    Friend WithEvents txtSuburb2 As System.Windows.Forms.TextBox
    Friend WithEvents txtState2 As System.Windows.Forms.TextBox
    Friend WithEvents txtPostCode2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCountry2 As System.Windows.Forms.TextBox
    Friend WithEvents lblError As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblFirstName = New System.Windows.Forms.Label()
        Me.txtFirstName = New System.Windows.Forms.TextBox()
        Me.lblCompanyName = New System.Windows.Forms.Label()
        Me.txtCompanyName = New System.Windows.Forms.TextBox()
        Me.lblIndustry = New System.Windows.Forms.Label()
        Me.txtIndustry = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblLastName = New System.Windows.Forms.Label()
        Me.txtLastName = New System.Windows.Forms.TextBox()
        Me.lblPosition = New System.Windows.Forms.Label()
        Me.txtPosition = New System.Windows.Forms.TextBox()
        Me.lblReEnter = New System.Windows.Forms.Label()
        Me.txtReEnter = New System.Windows.Forms.TextBox()
        Me.lblStreetAddress = New System.Windows.Forms.Label()
        Me.lblPostalAddress = New System.Windows.Forms.Label()
        Me.lblStreet = New System.Windows.Forms.Label()
        Me.txtStreet = New System.Windows.Forms.TextBox()
        Me.lblSuburb = New System.Windows.Forms.Label()
        Me.txtSuburb = New System.Windows.Forms.TextBox()
        Me.lblState = New System.Windows.Forms.Label()
        Me.txtState = New System.Windows.Forms.TextBox()
        Me.lblPostCode = New System.Windows.Forms.Label()
        Me.txtPostCode = New System.Windows.Forms.TextBox()
        Me.lblCountry = New System.Windows.Forms.Label()
        Me.txtCountry = New System.Windows.Forms.TextBox()
        Me.txtStreet2 = New System.Windows.Forms.TextBox()
        Me.txtSuburb2 = New System.Windows.Forms.TextBox()
        Me.txtState2 = New System.Windows.Forms.TextBox()
        Me.txtPostCode2 = New System.Windows.Forms.TextBox()
        Me.txtCountry2 = New System.Windows.Forms.TextBox()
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
        Me.Label1.Text = "Your details"
        '
        'lblFirstName
        '
        Me.lblFirstName.Location = New System.Drawing.Point(8, 39)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(86, 20)
        Me.lblFirstName.TabIndex = 1
        Me.lblFirstName.Text = "First name *"
        '
        'txtFirstName
        '
        Me.txtFirstName.Location = New System.Drawing.Point(96, 36)
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(134, 20)
        Me.txtFirstName.TabIndex = 2
        '
        'lblCompanyName
        '
        Me.lblCompanyName.Location = New System.Drawing.Point(8, 65)
        Me.lblCompanyName.Name = "lblCompanyName"
        Me.lblCompanyName.Size = New System.Drawing.Size(86, 20)
        Me.lblCompanyName.TabIndex = 3
        Me.lblCompanyName.Text = "Company"
        '
        'txtCompanyName
        '
        Me.txtCompanyName.Location = New System.Drawing.Point(96, 62)
        Me.txtCompanyName.Name = "txtCompanyName"
        Me.txtCompanyName.Size = New System.Drawing.Size(134, 20)
        Me.txtCompanyName.TabIndex = 4
        '
        'lblIndustry
        '
        Me.lblIndustry.Location = New System.Drawing.Point(8, 91)
        Me.lblIndustry.Name = "lblIndustry"
        Me.lblIndustry.Size = New System.Drawing.Size(86, 20)
        Me.lblIndustry.TabIndex = 5
        Me.lblIndustry.Text = "Industry"
        '
        'txtIndustry
        '
        Me.txtIndustry.Location = New System.Drawing.Point(96, 88)
        Me.txtIndustry.Name = "txtIndustry"
        Me.txtIndustry.Size = New System.Drawing.Size(134, 20)
        Me.txtIndustry.TabIndex = 6
        '
        'lblPassword
        '
        Me.lblPassword.Location = New System.Drawing.Point(8, 117)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(86, 20)
        Me.lblPassword.TabIndex = 7
        Me.lblPassword.Text = "Password *"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(96, 114)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(134, 20)
        Me.txtPassword.TabIndex = 8
        '
        'lblLastName
        '
        Me.lblLastName.Location = New System.Drawing.Point(240, 39)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(86, 20)
        Me.lblLastName.TabIndex = 9
        Me.lblLastName.Text = "Last name *"
        '
        'txtLastName
        '
        Me.txtLastName.Location = New System.Drawing.Point(328, 36)
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(136, 20)
        Me.txtLastName.TabIndex = 10
        '
        'lblPosition
        '
        Me.lblPosition.Location = New System.Drawing.Point(240, 65)
        Me.lblPosition.Name = "lblPosition"
        Me.lblPosition.Size = New System.Drawing.Size(86, 20)
        Me.lblPosition.TabIndex = 11
        Me.lblPosition.Text = "Position"
        '
        'txtPosition
        '
        Me.txtPosition.Location = New System.Drawing.Point(328, 62)
        Me.txtPosition.Name = "txtPosition"
        Me.txtPosition.Size = New System.Drawing.Size(136, 20)
        Me.txtPosition.TabIndex = 12
        '
        'lblReEnter
        '
        Me.lblReEnter.Location = New System.Drawing.Point(240, 117)
        Me.lblReEnter.Name = "lblReEnter"
        Me.lblReEnter.Size = New System.Drawing.Size(86, 20)
        Me.lblReEnter.TabIndex = 13
        Me.lblReEnter.Text = "Re-enter *"
        '
        'txtReEnter
        '
        Me.txtReEnter.Location = New System.Drawing.Point(328, 114)
        Me.txtReEnter.Name = "txtReEnter"
        Me.txtReEnter.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtReEnter.Size = New System.Drawing.Size(136, 20)
        Me.txtReEnter.TabIndex = 14
        '
        'lblStreetAddress
        '
        Me.lblStreetAddress.Location = New System.Drawing.Point(96, 148)
        Me.lblStreetAddress.Name = "lblStreetAddress"
        Me.lblStreetAddress.Size = New System.Drawing.Size(180, 20)
        Me.lblStreetAddress.TabIndex = 15
        Me.lblStreetAddress.Text = "Street address *"
        '
        'lblPostalAddress
        '
        Me.lblPostalAddress.Location = New System.Drawing.Point(284, 148)
        Me.lblPostalAddress.Name = "lblPostalAddress"
        Me.lblPostalAddress.Size = New System.Drawing.Size(180, 20)
        Me.lblPostalAddress.TabIndex = 16
        Me.lblPostalAddress.Text = "Postal address"
        '
        'lblStreet
        '
        Me.lblStreet.Location = New System.Drawing.Point(8, 173)
        Me.lblStreet.Name = "lblStreet"
        Me.lblStreet.Size = New System.Drawing.Size(86, 20)
        Me.lblStreet.TabIndex = 17
        Me.lblStreet.Text = "Street"
        '
        'txtStreet
        '
        Me.txtStreet.Location = New System.Drawing.Point(96, 170)
        Me.txtStreet.Name = "txtStreet"
        Me.txtStreet.Size = New System.Drawing.Size(180, 20)
        Me.txtStreet.TabIndex = 18
        '
        'lblSuburb
        '
        Me.lblSuburb.Location = New System.Drawing.Point(8, 199)
        Me.lblSuburb.Name = "lblSuburb"
        Me.lblSuburb.Size = New System.Drawing.Size(86, 20)
        Me.lblSuburb.TabIndex = 19
        Me.lblSuburb.Text = "Suburb"
        '
        'txtSuburb
        '
        Me.txtSuburb.Location = New System.Drawing.Point(96, 196)
        Me.txtSuburb.Name = "txtSuburb"
        Me.txtSuburb.Size = New System.Drawing.Size(180, 20)
        Me.txtSuburb.TabIndex = 20
        '
        'lblState
        '
        Me.lblState.Location = New System.Drawing.Point(8, 225)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(86, 20)
        Me.lblState.TabIndex = 21
        Me.lblState.Text = "State"
        '
        'txtState
        '
        Me.txtState.Location = New System.Drawing.Point(96, 222)
        Me.txtState.Name = "txtState"
        Me.txtState.Size = New System.Drawing.Size(180, 20)
        Me.txtState.TabIndex = 22
        '
        'lblPostCode
        '
        Me.lblPostCode.Location = New System.Drawing.Point(8, 251)
        Me.lblPostCode.Name = "lblPostCode"
        Me.lblPostCode.Size = New System.Drawing.Size(86, 20)
        Me.lblPostCode.TabIndex = 23
        Me.lblPostCode.Text = "Postcode"
        '
        'txtPostCode
        '
        Me.txtPostCode.Location = New System.Drawing.Point(96, 248)
        Me.txtPostCode.Name = "txtPostCode"
        Me.txtPostCode.Size = New System.Drawing.Size(180, 20)
        Me.txtPostCode.TabIndex = 24
        '
        'lblCountry
        '
        Me.lblCountry.Location = New System.Drawing.Point(8, 277)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.Size = New System.Drawing.Size(86, 20)
        Me.lblCountry.TabIndex = 25
        Me.lblCountry.Text = "Country"
        '
        'txtCountry
        '
        Me.txtCountry.Location = New System.Drawing.Point(96, 274)
        Me.txtCountry.Name = "txtCountry"
        Me.txtCountry.Size = New System.Drawing.Size(180, 20)
        Me.txtCountry.TabIndex = 26
        '
        'txtStreet2
        '
        Me.txtStreet2.Location = New System.Drawing.Point(284, 170)
        Me.txtStreet2.Name = "txtStreet2"
        Me.txtStreet2.Size = New System.Drawing.Size(180, 20)
        Me.txtStreet2.TabIndex = 27
        '
        'txtSuburb2
        '
        Me.txtSuburb2.Location = New System.Drawing.Point(284, 196)
        Me.txtSuburb2.Name = "txtSuburb2"
        Me.txtSuburb2.Size = New System.Drawing.Size(180, 20)
        Me.txtSuburb2.TabIndex = 28
        '
        'txtState2
        '
        Me.txtState2.Location = New System.Drawing.Point(284, 222)
        Me.txtState2.Name = "txtState2"
        Me.txtState2.Size = New System.Drawing.Size(180, 20)
        Me.txtState2.TabIndex = 29
        '
        'txtPostCode2
        '
        Me.txtPostCode2.Location = New System.Drawing.Point(284, 248)
        Me.txtPostCode2.Name = "txtPostCode2"
        Me.txtPostCode2.Size = New System.Drawing.Size(180, 20)
        Me.txtPostCode2.TabIndex = 30
        '
        'txtCountry2
        '
        Me.txtCountry2.Location = New System.Drawing.Point(284, 274)
        Me.txtCountry2.Name = "txtCountry2"
        Me.txtCountry2.Size = New System.Drawing.Size(180, 20)
        Me.txtCountry2.TabIndex = 31
        '
        'lblError
        '
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(8, 306)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(456, 40)
        Me.lblError.TabIndex = 32
        '
        'ctl05Details1
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.txtCountry2)
        Me.Controls.Add(Me.txtPostCode2)
        Me.Controls.Add(Me.txtState2)
        Me.Controls.Add(Me.txtSuburb2)
        Me.Controls.Add(Me.txtStreet2)
        Me.Controls.Add(Me.txtCountry)
        Me.Controls.Add(Me.lblCountry)
        Me.Controls.Add(Me.txtPostCode)
        Me.Controls.Add(Me.lblPostCode)
        Me.Controls.Add(Me.txtState)
        Me.Controls.Add(Me.lblState)
        Me.Controls.Add(Me.txtSuburb)
        Me.Controls.Add(Me.lblSuburb)
        Me.Controls.Add(Me.txtStreet)
        Me.Controls.Add(Me.lblStreet)
        Me.Controls.Add(Me.lblPostalAddress)
        Me.Controls.Add(Me.lblStreetAddress)
        Me.Controls.Add(Me.txtReEnter)
        Me.Controls.Add(Me.lblReEnter)
        Me.Controls.Add(Me.txtPosition)
        Me.Controls.Add(Me.lblPosition)
        Me.Controls.Add(Me.txtLastName)
        Me.Controls.Add(Me.lblLastName)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.txtIndustry)
        Me.Controls.Add(Me.lblIndustry)
        Me.Controls.Add(Me.txtCompanyName)
        Me.Controls.Add(Me.lblCompanyName)
        Me.Controls.Add(Me.txtFirstName)
        Me.Controls.Add(Me.lblFirstName)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ctl05Details1"
        Me.Size = New System.Drawing.Size(472, 368)
        Me.ResumeLayout(False)

    End Sub

End Class
