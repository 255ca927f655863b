''' <summary>
''' Page 6: how to reach the client, mailing choices and the currency to pay in. Each control is
''' named as its key in SaveData and as its field in gobjDataColl, which fills it.
''' </summary>
Friend Class ctl06Details2
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        cboCurrency.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Check boxes give "True" or "False".
    ''' </summary>
    Public Function SaveData() As Collection
        SaveData = New Collection
        For Each ctl As Control In Controls
            If TypeOf ctl Is CheckBox Then
                SaveData.Add(CType(ctl, CheckBox).Checked.ToString, ctl.Name)
            ElseIf TypeOf ctl Is TextBox Or TypeOf ctl Is ComboBox Then
                SaveData.Add(ctl.Text.Trim, ctl.Name)
            End If
        Next
    End Function

    Public Function Valid() As Boolean
        lblError.Text = IIf(txtEmail.Text.Trim = "", "Please enter your email address.", "")
        Valid = lblError.Text = ""
    End Function

    ''' <summary>
    ''' The email given on page 4 is the default.
    ''' </summary>
    Private Sub ctl06Details2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        For Each ctl As Control In Controls
            If TypeOf ctl Is CheckBox Then
                CType(ctl, CheckBox).Checked = CallByName(gobjDataColl, ctl.Name, CallType.Get)
            ElseIf TypeOf ctl Is TextBox Then
                ctl.Text = CallByName(gobjDataColl, ctl.Name, CallType.Get)
            End If
        Next
        If txtEmail.Text = "" Then txtEmail.Text = gobjDataColl.txtNewClientEmail & gobjDataColl.txtCurrClientEmail
        If gobjDataColl.cboCurrency <> "" Then cboCurrency.SelectedItem = gobjDataColl.cboCurrency
    End Sub

End Class
