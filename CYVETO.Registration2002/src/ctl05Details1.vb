''' <summary>
''' Page 5: the client's name, password and addresses. Each text box is named as its key in
''' SaveData and as its field in gobjDataColl, which fills it (after a client login, for example).
''' </summary>
Friend Class ctl05Details1
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Function SaveData() As Collection
        SaveData = New Collection
        For Each ctl As Control In Controls
            If TypeOf ctl Is TextBox Then SaveData.Add(ctl.Text.Trim, ctl.Name)
        Next
    End Function

    ''' <summary>
    ''' The fields marked * must be filled in and the two passwords must be the same.
    ''' </summary>
    Public Function Valid() As Boolean
        lblError.Text = ""
        For Each txt As TextBox In New TextBox() {txtFirstName, txtLastName, txtPassword, txtReEnter, txtStreet, txtSuburb, txtState, txtPostCode, txtCountry}
            If txt.Text.Trim = "" Then lblError.Text = "Please fill in the fields marked *."
        Next
        If lblError.Text = "" And txtPassword.Text <> txtReEnter.Text Then lblError.Text = "The two passwords are not the same."
        Valid = lblError.Text = ""
    End Function

    Private Sub ctl05Details1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each ctl As Control In Controls
            If TypeOf ctl Is TextBox Then ctl.Text = CallByName(gobjDataColl, ctl.Name, CallType.Get)
        Next
    End Sub

End Class
