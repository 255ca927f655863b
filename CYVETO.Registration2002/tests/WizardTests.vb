Imports CYVETO.Registration2002

''' <summary>
''' The registration wizard through frmWizard itself, against the licence server's stand-in
''' (stubs/RegistrationService, on 127.0.0.1:8089), which refuses every login, order and key.
''' </summary>
Public Class WizardTests

    ''' <summary>
    ''' The one page on the wizard after the last click.
    ''' </summary>
    Private Shared Function Page(ByVal frm As frmWizard) As Object
        ' Returns the first UserControl among the form's direct children, or Nothing if there is
        ' none; it is typed Object so callers assign it to a page type, and a wrong page fails
        ' with a cast error.
        For Each ctl As Control In frm.Controls
            If TypeOf ctl Is UserControl Then Return ctl
        Next
        Return Nothing
    End Function

    Private Shared Function Wizard(ByVal intPage As Integer) As frmWizard
        ' A fresh data collection per test, marked as trialling, so no entry from an earlier test
        ' reaches the pages.
        gobjDataColl = New DataCollection With {.strIsRegistered = "Trialling"}
        Wizard = New frmWizard
        Wizard.Show()
        ' ShowPage jumps straight to the page under test, skipping the pages before it.
        Wizard.ShowPage(intPage)
    End Function

    <Fact>
    Public Sub WizardGoesThroughItsPagesAndStaysOnAPageNotFilledIn()
        Dim frm As frmWizard = Wizard(2)
        Dim p2 As ctl02Method = Page(frm)
        p2.optRegisterNow.Checked = True
        frm.cmdNext_Click(Nothing, EventArgs.Empty)
        ' Same instance: Next with Register Now chosen and no key leaves page 2 in place.
        Assert.Same(p2, Page(frm))
        Assert.Equal("Please enter your registration key.", p2.lblError.Text)

        p2.optRegisterBy.Checked = True
        p2.cboRegisterBy.Text = "Fax"
        ' Registering by fax goes from page 2 to page 4, the client page.
        frm.cmdNext_Click(Nothing, EventArgs.Empty)
        Dim p4 As ctl04Client = Page(frm)
        p4.txtEmail.Text = "new@client.example"
        frm.cmdNext_Click(Nothing, EventArgs.Empty)

        Dim p5 As ctl05Details1 = Page(frm)
        frm.cmdNext_Click(Nothing, EventArgs.Empty)
        ' Page 5 refuses Next while any field marked * is empty; filling the nine boxes below is
        ' enough to move on.
        Assert.Same(p5, Page(frm))
        Assert.Equal("Please fill in the fields marked *.", p5.lblError.Text)
        For Each txt As TextBox In New TextBox() {p5.txtFirstName, p5.txtLastName, p5.txtPassword, p5.txtReEnter, p5.txtStreet, p5.txtSuburb, p5.txtState, p5.txtPostCode, p5.txtCountry}
            txt.Text = "Ann"
        Next
        frm.cmdNext_Click(Nothing, EventArgs.Empty)
        ' Leaving page 5 copies its text boxes into gobjDataColl.
        Assert.Equal("Ann", gobjDataColl.txtPostCode)

        Dim p6 As ctl06Details2 = Page(frm)
        ' Page 6 carries over the email given on page 4; its currency and no-email defaults are
        ' saved when Next leaves it.
        Assert.Equal("new@client.example", p6.txtEmail.Text)
        frm.cmdNext_Click(Nothing, EventArgs.Empty)
        Assert.Equal("AUD", gobjDataColl.cboCurrency)
        Assert.False(gobjDataColl.chkNoEmail)

        ' The stand-in knows no price; a credit card needs its details.
        Dim p7 As ctl07Payment = Page(frm)
        Assert.StartsWith("The price could not be obtained", p7.lblPrice.Text)
        ' With the default payment type Next stays on page 7 until card details are given; Cheque
        ' needs none.
        frm.cmdNext_Click(Nothing, EventArgs.Empty)
        Assert.Same(p7, Page(frm))
        p7.cboPaymentType.Text = "Cheque"

        ' The web order, which page 2 takes only after reaching the Internet, is refused.
        gobjDataColl.cboRegisterBy = "Web (Recommended)"
        frm.cmdNext_Click(Nothing, EventArgs.Empty)
        Dim p8 As ctl08Working = Page(frm)
        Assert.Equal("Cheque", gobjDataColl.cboPaymentType)
        ' Page 8 reports the refusal and disables Next, so the wizard cannot go on past it.
        Assert.StartsWith("The registration server did not accept your order.", p8.lblStatus.Text)
        Assert.False(frm.cmdNext.Enabled)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub ClientLoginIsRefusedAndStaysOnTheClientPage()
        Dim frm As frmWizard = Wizard(4)
        Dim p4 As ctl04Client = Page(frm)
        p4.optCurrent.Checked = True
        p4.txtEmail.Text = "old@client.example"
        p4.txtPassword.Text = "secret"
        frm.cmdNext_Click(Nothing, EventArgs.Empty)
        Assert.Same(p4, Page(frm))
        ' A refused login keeps the user on page 4 with its message.
        Assert.Equal("The email address or the password is not correct.", p4.lblLoginError.Text)
        frm.Dispose()
    End Sub

    <Fact>
    Public Sub RegistrationKeyIsRefusedByTheLicenceServer()
        Dim frm As frmWizard = Wizard(2)
        Dim p2 As ctl02Method = Page(frm)
        p2.optRegisterNow.Checked = True
        p2.txtRegBox.Text = "KEY-1234"
        frm.cmdNext_Click(Nothing, EventArgs.Empty)
        Dim p10 As ctl10Registered = Page(frm)
        ' CheckRegistrationId gets "" from the server, so the not-accepted text stays, nothing is
        ' written to the XML file and the status remains Trialling.
        Assert.StartsWith("The registration key KEY-1234 was not accepted.", p10.lblResult.Text)
        Assert.Equal("Trialling", gobjDataColl.strIsRegistered)
        frm.Dispose()
    End Sub

End Class
