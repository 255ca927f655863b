''' <summary>
''' Page 8: places the order. By the web it goes to the registration server, which answers with
''' an order number, 0 when it refuses the order; by fax or post it is saved as an order form to
''' print and send. Next stays off until the order is placed.
''' </summary>
Friend Class ctl08Working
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

    Public Sub RefreshForm(ByVal wizard As frmWizard)
        wizard.cmdNext.Enabled = False

        If gobjDataColl.cboRegisterBy = "Web (Recommended)" Then
            Dim MyFormWorking As New FormWorking
            MyFormWorking.Show()
            MyFormWorking.Refresh()
            Dim intOrderID As Integer = 0
            Try
                Dim objWS As New CYVETOWebService.Registration
                With gobjDataColl
                    intOrderID = objWS.RegistrationOrderInsert(Contact(), .txtProductName, .txtProductVersion, .cboCurrency, .cboPaymentType, .TxtCardName, .txtCardNo, .txtExpiryDate, .txtPaymentDetails)
                End With
                lblStatus.Text = IIf(intOrderID = 0, "The registration server did not accept your order. Click Previous to check your details and payment, or register by fax or post.", "Your order number is " & intOrderID & ".")
            Catch ex As Exception
                lblStatus.Text = "The registration server could not be reached (" & ex.Message & "). Click Previous to try again, or register by fax or post."
            End Try
            MyFormWorking.Close()
            wizard.cmdNext.Enabled = intOrderID <> 0
        Else
            Dim dlgSave As New SaveFileDialog
            dlgSave.FileName = "OrderForm.txt"
            dlgSave.Filter = "Text files (*.txt)|*.txt"
            If dlgSave.ShowDialog() = DialogResult.OK Then
                gOrderFormSaveFileName = dlgSave.FileName
                System.IO.File.WriteAllText(gOrderFormSaveFileName, OrderForm())
                lblStatus.Text = "Your order form was saved as " & gOrderFormSaveFileName & ". Please print it and send it to us by " & gobjDataColl.cboRegisterBy.ToLower & "."
                wizard.cmdNext.Enabled = True
            Else
                lblStatus.Text = "The order form was not saved. Click Previous and Next to save it."
            End If
        End If
    End Sub

    ''' <summary>
    ''' The client as the web service takes it, from the pages before.
    ''' </summary>
    Private Function Contact() As CYVETOWebService.clsContactFullDetails
        Contact = New CYVETOWebService.clsContactFullDetails
        With gobjDataColl
            Contact.ContactID = Val(.txtClientContactID) : Contact.Concurrency = .txtConcurrency
            Contact.Email = .txtEmail : Contact.Password = .TxtPassword
            Contact.FirstName = .txtFirstName : Contact.Surname = .txtLastName
            Contact.CoName = .txtCompanyName : Contact.Industry = .txtIndustry : Contact.Position = .txtPosition
            Contact.Address = .txtStreet : Contact.Suburb = .txtSuburb : Contact.State = .txtState
            Contact.Postcode = .txtPostCode : Contact.Country = .txtCountry
            Contact.PAddress = .txtStreet2 : Contact.PSuburb = .txtSuburb2 : Contact.PState = .txtState2
            Contact.PPostcode = .txtPostcode2 : Contact.PCountry = .txtCountry2
            Contact.PhoneW = .txtPhoneWork : Contact.FaxW = .txtFaxWork : Contact.PhoneH = .txtPhoneHome
            Contact.FaxH = .txtFaxHome : Contact.PhoneOther = .txtMobile : Contact.WWW = .txtwww
            Contact.ReferredBy = .txtFindUs : Contact.SearchEngine = .txtSearchEngine : Contact.Note = .txtComments
            Contact.OffMailingEmail = .chkNoEmail : Contact.OffMailingPostal = .chkNoPost : Contact.OffMailingFax = .chkNoFax
        End With
    End Function

    ''' <summary>
    ''' One "name: value" line for the product, each contact detail but the password, and the payment.
    ''' </summary>
    Private Function OrderForm() As String
        Dim objContact As CYVETOWebService.clsContactFullDetails = Contact()
        With gobjDataColl
            OrderForm = "Order: " & .txtProductName & " " & .txtProductVersion & vbCrLf
            For Each fld As System.Reflection.FieldInfo In GetType(CYVETOWebService.clsContactFullDetails).GetFields
                If fld.Name <> "Password" Then OrderForm &= fld.Name & ": " & Convert.ToString(fld.GetValue(objContact)) & vbCrLf
            Next
            OrderForm &= "Currency: " & .cboCurrency & vbCrLf & "Payment: " & .cboPaymentType & vbCrLf & "Name on card: " & .TxtCardName & vbCrLf & _
                "Card number: " & .txtCardNo & vbCrLf & "Expiry date: " & .txtExpiryDate & vbCrLf & "Payment details: " & .txtPaymentDetails & vbCrLf
        End With
    End Function

End Class
