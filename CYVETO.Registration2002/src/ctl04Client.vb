''' <summary>
''' Page 4: a new client gives an email address, an existing one logs in with email and password.
''' frmWizard checks them with the web service and calls UpdateUI when that fails.
''' </summary>
Friend Class ctl04Client
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Style is "New" or "Current"; Password is only used for a current client.
    ''' </summary>
    Public Function SaveData() As Collection
        SaveData = New Collection
        SaveData.Add(IIf(optNew.Checked, "New", "Current"), "Style")
        SaveData.Add(txtEmail.Text.Trim, "Email")
        SaveData.Add(txtPassword.Text, "Password")
    End Function

    Public Function Valid() As Boolean
        lblEmailError.Text = IIf(txtEmail.Text.Trim = "", "Please enter your email address.", "")
        lblLoginError.Text = IIf(optCurrent.Checked And txtPassword.Text = "", "Please enter your password.", "")
        Valid = lblEmailError.Text = "" And lblLoginError.Text = ""
    End Function

    ''' <summary>
    ''' Shows why the last check with the web service failed.
    ''' </summary>
    Public Sub UpdateUI()
        If Not gobjDataColl.bolLoginError Then Exit Sub

        If Not gobjDataColl.bolConnectionToWebservice Then
            lblLoginError.Text = "The registration server could not be reached. Try again later, or click Previous and register by fax or post."
        ElseIf optNew.Checked Then
            lblEmailError.Text = "This email address is already registered. Please log in as an existing client."
        Else
            lblLoginError.Text = "The email address or the password is not correct."
        End If
    End Sub

    Private Sub optCurrent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optCurrent.CheckedChanged
        txtPassword.Enabled = optCurrent.Checked
    End Sub

End Class
