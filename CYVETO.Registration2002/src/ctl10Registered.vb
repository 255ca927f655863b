''' <summary>
''' Page 10: checks the registration key with the registration server. Only a key the server
''' accepts registers the product.
''' </summary>
Friend Class ctl10Registered
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' This page takes no input.
    ''' </summary>
    Public Function SaveData() As Collection
        SaveData = New Collection
    End Function

    Public Function Valid() As Boolean
        Valid = True
    End Function

    ''' <summary>
    ''' The server answers with the name the key is registered to, or "" when it refuses the key.
    ''' </summary>
    Public Sub CheckRegistrationId(ByVal wizard As frmWizard)
        wizard.cmdNext.Text = "Finish"

        If gobjDataColl.txtRegBox = "" Then
            lblResult.Text = "No registration key was entered. Once you have your key, choose Register and enter it."
            Exit Sub
        End If

        Dim strRegisteredTo As String = ""
        Dim MyFormWorking As New FormWorking
        MyFormWorking.Show()
        MyFormWorking.Refresh()
        Try
            Dim objWS As New CYVETOWebService.Registration
            strRegisteredTo = objWS.RegistrationIDVerify(gobjDataColl.txtRegBox, gobjDataColl.txtProductName, gobjDataColl.txtProductVersion)
            lblResult.Text = "The registration key " & gobjDataColl.txtRegBox & " was not accepted. Please check the key and try again."
        Catch ex As Exception
            lblResult.Text = "The registration server could not be reached (" & ex.Message & "). Please try again later."
        End Try
        MyFormWorking.Close()

        If strRegisteredTo <> "" Then
            Dim objPublicMethods As New PublicMethods
            objPublicMethods.WriteXMLFile(XMLRowNumber.RegisteredTo, strRegisteredTo)
            objPublicMethods.WriteXMLFile(XMLRowNumber.RegistrationKey, gobjDataColl.txtRegBox)
            objPublicMethods.WriteXMLFile(XMLRowNumber.IsRegistered, "True")
            gobjDataColl.strIsRegistered = "Registered"
            lblResult.Text = "Thank you. " & gobjDataColl.txtProductName & " is now registered to " & strRegisteredTo & "."
        End If
    End Sub

End Class
