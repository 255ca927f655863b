''' <summary>
''' Page 2: register by a method (the web, fax or post) or enter a key already bought.
''' </summary>
Friend Class ctl02Method
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        cboRegisterBy.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Method is "RegisterBy" or "RegisterNow"; MethodDetail is the chosen method or the key.
    ''' </summary>
    Public Function SaveData() As Collection
        SaveData = New Collection
        If optRegisterNow.Checked Then
            SaveData.Add("RegisterNow", "Method")
            SaveData.Add(txtRegBox.Text.Trim, "MethodDetail")
        Else
            SaveData.Add("RegisterBy", "Method")
            SaveData.Add(cboRegisterBy.Text, "MethodDetail")
        End If
    End Function

    Public Function Valid() As Boolean
        Valid = Not (optRegisterNow.Checked And txtRegBox.Text.Trim = "")
        lblError.Text = IIf(Valid, "", "Please enter your registration key.")
    End Function

End Class
