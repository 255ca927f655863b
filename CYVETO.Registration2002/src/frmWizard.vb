' Runs a registration wizard on one form, showing one page control at a time in a fixed area
' beside the buttons. Pages are built when first needed and kept in Pages under their number, so a
' page keeps its entries when the user returns to it. The Next and Previous handlers choose the
' following page from intCurrentPage, and copy each page's SaveData values into the shared
' gobjDataColl before moving on. ProcessPage2 and ProcessPage4 choose the path from the user's
' answers by probing a server or calling the registration web service. Accept and Cancel set
' gbolUserAcceptedAgreement and close the wizard through the shadowing Hide.
Imports System.Net

Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	''' <summary>
	''' The version text set here is replaced on Load by the assembly's major and minor version.
	''' </summary>
	Public Sub New()
		MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        lblVersion.Text = gstrRegVersion

    End Sub

#End Region

	''' <summary>
	''' Resets the buttons for the current mode, swaps the displayed page for page PageID, and then
	''' applies changes for that page; only IDs 0 to 10 are built here.
	''' </summary>
	Public Sub ShowPage(ByVal PageID As Integer)

        ' In about mode Previous is hidden, Next is offered as "Register Now" only while
        ' strIsRegistered is not exactly "Registered", and Accept becomes OK.
        If gobjDataColl.bolAboutScreen Then
            cmdPrevious.Visible = False
            cmdPrevious.Enabled = False
            cmdPrevious.Text = "< Previous"

            If gobjDataColl.strIsRegistered <> "Registered" Then
                cmdNext.Visible = True
                cmdNext.Enabled = True
                cmdNext.Text = "Register Now"
            Else
                cmdNext.Visible = False
                cmdNext.Enabled = False
            End If

            cmdAccept.Visible = True
            cmdAccept.Enabled = True
            cmdAccept.Text = "OK"

            cmdCancel.Visible = False

        Else
            ' In wizard mode all four buttons get their standard captions; the per-page Select
            ' below then hides or disables some of them.
            cmdPrevious.Text = "< Previous"
            cmdPrevious.Visible = True
            cmdPrevious.Enabled = True
            cmdNext.Visible = True
            cmdNext.Enabled = True
            cmdNext.Text = "Next >"
            cmdAccept.Visible = True
            cmdAccept.Enabled = True
            cmdAccept.Text = "I Agree"
            cmdCancel.Visible = True
            cmdCancel.Enabled = True
            cmdCancel.Text = "Cancel"
        End If

        ' Any failure while taking the old page off the form is ignored, so the new page is still
        ' shown.
        Try
            If Me.Controls.Contains(ctlPage) Then Me.Controls.Remove(ctlPage)
        Catch
        End Try

        intCurrentPage = PageID

        ' Location, size and colour are set only when a page is first built; a cached page keeps
        ' them.
        If Pages.Contains(PageID.ToString) Then
            ctlPage = CType(Pages.Item(PageID.ToString), Control)
        Else
            Select Case PageID
                Case 0 : Pages.Add(PageID.ToString, New ctl00Intro())
                Case 1 : Pages.Add(PageID.ToString, New ctl01About())
                Case 2 : Pages.Add(PageID.ToString, New ctl02Method())
                Case 3 : Pages.Add(PageID.ToString, New ctl03Connection())
                Case 4 : Pages.Add(PageID.ToString, New ctl04Client())
                Case 5 : Pages.Add(PageID.ToString, New ctl05Details1())
                Case 6 : Pages.Add(PageID.ToString, New ctl06Details2())
                Case 7 : Pages.Add(PageID.ToString, New ctl07Payment())
                Case 8 : Pages.Add(PageID.ToString, New ctl08Working())
                Case 9 : Pages.Add(PageID.ToString, New ctl09Paid())
                Case 10 : Pages.Add(PageID.ToString, New ctl10Registered())
            End Select

            ' ScreenFactor scales the 96-DPI layout numbers; at 120 DPI it is 1.25, so the page
            ' sits at 149,95 (148.75 rounded) with size 590 by 460.
            Dim Graphics As Graphics = Me.CreateGraphics
            Dim ScreenFactor As Double = Graphics.DpiX / 96
            Graphics.Dispose()

            ctlPage = Pages.Item(PageID.ToString)
            With ctlPage
                .BackColor = System.Drawing.Color.White
                .Location = New System.Drawing.Point(119 * ScreenFactor, 76 * ScreenFactor)
                .Name = "ctlPage" & PageID.ToString
                .Size = New System.Drawing.Size(472 * ScreenFactor, 368 * ScreenFactor)
                .TabIndex = 1
            End With
        End If

        ' Page 0 hides all four buttons, pages 1 and 9 disable Previous and page 9 also hides
        ' Next. Pages 7, 8 and 10 get late-bound calls that run every time they are shown, not
        ' just when they are built.
        Select Case PageID
            Case 0
                cmdPrevious.Visible = False
                cmdNext.Visible = False
                cmdAccept.Visible = False
                cmdCancel.Visible = False
            Case 1
                cmdPrevious.Visible = False
                cmdPrevious.Enabled = False
            Case 7
                CType(Pages.Item(PageID.ToString), Object).UpdateProductPrice()
            Case 8 : CType(Pages.Item(PageID.ToString), Object).RefreshForm(Me)
            Case 9
                cmdPrevious.Visible = False
                cmdPrevious.Enabled = False
                cmdNext.Visible = False
            Case 10 : CType(Pages.Item(PageID.ToString), Object).CheckRegistrationId(Me)
        End Select

        ' The page is added only after it is chosen and placed, so it appears with its final
        ' layout.
        Me.Controls.Add(ctlPage)

	End Sub

    ''' <summary>
    ''' The wizard ends itself with Hide. Shown as a dialog, it ends through DialogResult, which
    ''' hides it all the same but also enables again the windows that the dialog disabled: Mono
    ''' leaves them disabled after a plain Hide.
    ''' </summary>
    Public Shadows Sub Hide()
        If Me.Modal Then Me.DialogResult = DialogResult.OK Else MyBase.Hide()
    End Sub

    ''' <summary>
    ''' Records acceptance and then closes the wizard through the shadowing Hide.
    ''' </summary>
    Sub cmdAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccept.Click

        gbolUserAcceptedAgreement = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Records refusal; on the first Cancel it may also use up one of the allowed uses before
    ''' closing.
    ''' </summary>
    Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        gbolUserAcceptedAgreement = False

        'if does have uses up the count before exiting
        If Not gbolIncreasedUsersUses Then
            'so calling it once won't increment the noOfUses count again
            gbolIncreasedUsersUses = True

            Dim objPublicMethods As New PublicMethods

            Dim intUsesRemaing As Integer = objPublicMethods.UsesRemaining(gobjDataColl.strUsesType)

            ' Nothing is counted when no uses remain, so Cancel never pushes the count past zero
            ' remaining.
            If gobjDataColl.strUsesType = enumRegisterType.Uses And intUsesRemaing > 0 Then
                objPublicMethods.IncrementNoOfUses()
            End If
        End If

        Me.Hide()
    End Sub

    ''' <summary>
    ''' The current page must pass its own Valid check; if it fails, Next does nothing and the page
    ''' stays.
    ''' </summary>
    Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click

        If Not ctlPage.Valid() Then Exit Sub

        Select Case intCurrentPage

            ' The intro goes straight to page 2, skipping the about page.
            Case 0 : ShowPage(2)
            Case 2 : ProcessPage2()
            ' Page 3 moves on to page 4 only when no registration code is stored in txtRegBox;
            ' otherwise Next leaves page 3 showing.
            Case 3 : If gobjDataColl.txtRegBox = "" Then ShowPage(4)
            Case 4 : ProcessPage4()

            ' SaveData is called again for each field, and each key must match a name the page
            ' puts in its result.
            Case 5
                Dim page As ctl05Details1 = ctlPage

                gobjDataColl.txtFirstName = page.SaveData().Item("txtFirstName").ToString
                gobjDataColl.txtLastName = page.SaveData().Item("txtLastName").ToString
                gobjDataColl.txtCompanyName = page.SaveData().Item("txtCompanyName").ToString
                gobjDataColl.txtPosition = page.SaveData().Item("txtPosition").ToString
                gobjDataColl.txtIndustry = page.SaveData().Item("txtIndustry").ToString
                gobjDataColl.TxtPassword = page.SaveData().Item("txtPassword").ToString
                gobjDataColl.TxtReEnter = page.SaveData().Item("txtReEnter").ToString

                gobjDataColl.txtStreet = page.SaveData().Item("txtStreet").ToString
                gobjDataColl.txtSuburb = page.SaveData().Item("txtSuburb").ToString
                gobjDataColl.txtState = page.SaveData().Item("txtState").ToString
                gobjDataColl.txtPostCode = page.SaveData().Item("txtPostCode").ToString
                gobjDataColl.txtCountry = page.SaveData().Item("txtCountry").ToString
                gobjDataColl.txtStreet2 = page.SaveData().Item("txtStreet2").ToString
                gobjDataColl.txtSuburb2 = page.SaveData().Item("txtSuburb2").ToString
                gobjDataColl.txtState2 = page.SaveData().Item("txtState2").ToString
                gobjDataColl.txtPostcode2 = page.SaveData().Item("txtPostCode2").ToString
                gobjDataColl.txtCountry2 = page.SaveData().Item("txtCountry2").ToString

                ShowPage(6)

            Case 6
                Dim page As ctl06Details2 = ctlPage

                gobjDataColl.txtPhoneWork = page.SaveData().Item("txtPhoneWork").ToString
                gobjDataColl.txtPhoneHome = page.SaveData().Item("txtPhoneHome").ToString
                gobjDataColl.txtMobile = page.SaveData().Item("txtMobile").ToString
                gobjDataColl.txtFaxWork = page.SaveData().Item("txtFaxWork").ToString
                gobjDataColl.txtFaxHome = page.SaveData().Item("txtFaxHome").ToString
                gobjDataColl.txtwww = page.SaveData().Item("txtwww").ToString
                gobjDataColl.txtEmail = page.SaveData().Item("txtEmail").ToString

                gobjDataColl.txtFindUs = page.SaveData().Item("txtFindUs").ToString
                gobjDataColl.txtSearchEngine = page.SaveData().Item("txtSearchEngine").ToString

                ' The check boxes come back as text; Convert.ToBoolean accepts only "True" or
                ' "False", in any case, and throws FormatException for anything else.
                gobjDataColl.chkNoEmail = Convert.ToBoolean(page.SaveData().Item("chkNoEmail").ToString)
                gobjDataColl.chkNoPost = Convert.ToBoolean(page.SaveData().Item("chkNoPost").ToString)
                gobjDataColl.chkNoFax = Convert.ToBoolean(page.SaveData().Item("chkNoFax").ToString)

                gobjDataColl.cboCurrency = page.SaveData().Item("cboCurrency").ToString

                ShowPage(7)

            Case 7
                Dim page As ctl07Payment = ctlPage

                gobjDataColl.cboPaymentType = page.SaveData().Item("cboPaymentType").ToString
                gobjDataColl.TxtCardName = page.SaveData().Item("TxtCardName").ToString
                gobjDataColl.txtCardNo = page.SaveData().Item("txtCardNo").ToString
                gobjDataColl.txtExpiryDate = page.SaveData().Item("txtExpiryDate").ToString
                gobjDataColl.txtPaymentDetails = page.SaveData().Item("txtPaymentDetails").ToString
                gobjDataColl.txtComments = page.SaveData().Item("txtComments").ToString

                ShowPage(8)

            ' Pages 8 and 9 just step forward; the page controls do their work when shown.
            Case 8 : ShowPage(9)

            Case 9 : ShowPage(10)

            ' Page 10 is the last page, so Next closes the wizard.
            Case 10 : Me.Hide()

            ' Of pages 0 to 10, only page 1 reaches this branch, so it moves on to page 2.
            Case Else
                If gobjDataColl.bolAboutScreen Then
                    cmdNext.Visible = True
                    cmdNext.Enabled = True
                    cmdNext.Text = "Next >"
                    cmdPrevious.Visible = True
                    cmdPrevious.Enabled = True
                    cmdPrevious.Text = "< Previous"
                End If
                ShowPage(Convert.ToInt16(intCurrentPage + 1))

        End Select

    End Sub

    ''' <summary>
    ''' Page 1 has no page before it, and page 2 goes back to the about page or the intro depending
    ''' on the mode. Page 4 goes back past the connection page to 2, and page 10, reached straight
    ''' from 2 through RegisterNow, also returns to 2. Other pages step back one, e.g. 6 to 5.
    ''' </summary>
    Private Sub cmdPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrevious.Click

        Select Case intCurrentPage
            Case 1 : Exit Sub
            Case 2
                If gobjDataColl.bolAboutScreen Then
                    ShowPage(1)
                Else
                    ShowPage(0)
                End If
            Case 4 : ShowPage(2)
            Case 10 : ShowPage(2)
            Case Else
                ShowPage(Convert.ToInt16(intCurrentPage - 1))
        End Select

    End Sub

    ''' <summary>
    ''' Moves the privacy link and version label onto the picture boxes, so their transparent
    ''' backgrounds show the image behind.
    ''' </summary>
    Private Sub frmWizard_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Set the Label as parent of Linklbl and set the backcolor to transparent
        lklPrivacy.Parent = PictureBox1
        ' FromArgb(0, colour) keeps the colour's RGB with alpha 0, which makes the background
        ' fully transparent.
        lklPrivacy.BackColor = System.Drawing.Color.FromArgb(0, lklPrivacy.BackColor)
        ' Top is now measured from the picture box, so its Top is subtracted to keep the link in
        ' place; e.g. 300 minus 280 gives 20.
        lklPrivacy.Top = lklPrivacy.Top - PictureBox1.Top

        lblVersion.Parent = PictureBox2
        lblVersion.BackColor = System.Drawing.Color.FromArgb(0, lblVersion.BackColor)
        lblVersion.Text = "V" & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major.ToString() & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor.ToString()


    End Sub

#Region " Private functions "

    ''' <summary>
    ''' "RegisterBy" stores the chosen method and clears txtRegBox, which lets page 3's Next check
    ''' pass. Web registration probes the server first: success goes to page 4 and failure to page
    ''' 3, while other methods go to page 4 directly. "RegisterNow" stores the entered code in
    ''' txtRegBox and jumps to page 10, and any other value leaves the page as it is.
    ''' </summary>
    Private Sub ProcessPage2()
        Dim page As ctl02Method = ctlPage

        If page.SaveData().Item("Method").ToString = "RegisterBy" Then
            gobjDataColl.cboRegisterBy = page.SaveData().Item("MethodDetail").ToString
            gobjDataColl.txtRegBox = ""

            If gobjDataColl.cboRegisterBy = "Web (Recommended)" Then
                Dim strCheckConnectionToServer As String = My.Settings.ConnectionCheckAddress 'the address the reachability probe looks up
                Dim MyfrmWorking As New FormWorking

                ' Refresh paints the working form before the lookup blocks the UI thread.
                MyfrmWorking.Show()
                MyfrmWorking.Refresh()

                Try
                    ' Any exception from this lookup is treated as no connection, and the wizard
                    ' falls back to page 3.
                    Dim ip As IPHostEntry = Dns.GetHostByAddress(strCheckConnectionToServer)
                    ' Connection is possible
                    ' WARNING: CONNECTION WILL STILL TIME OUT. THOUGH NO ERROR HANDLING IS NECISERY SINCE AN OPTION IS GIVEN TO USER TO REGISTER BY POST
                    ShowPage(4)
                    MyfrmWorking.Hide()
                Catch
                    MyfrmWorking.Hide()
                    ' If connection is not possible show connection form
                    ShowPage(3)
                End Try
                ' The working form is disposed after either branch has hidden it.
                MyfrmWorking.Dispose()
            Else
                ShowPage(4)
            End If


        ElseIf page.SaveData().Item("Method").ToString = "RegisterNow" Then

            gobjDataColl.cboRegisterBy = ""
            gobjDataColl.txtRegBox = page.SaveData().Item("MethodDetail").ToString
            ShowPage(10)

        End If
    End Sub

    ''' <summary>
    ''' A "New" style checks whether the email is already in use and otherwise signs in an existing
    ''' client. An error keeps page 4 with its message, and success prefills the details and goes to
    ''' page 5.
    ''' </summary>
    Private Sub ProcessPage4()
        Dim page As ctl04Client = ctlPage

        ' Old messages and the earlier attempt's emails and password are cleared, so only the
        ' fields for the chosen style carry values.
        page.lblEmailError.Text = ""
        page.lblLoginError.Text = ""
        gobjDataColl.txtNewClientEmail = ""
        gobjDataColl.txtCurrClientEmail = ""
        gobjDataColl.txtCurrPassword = ""

        If page.SaveData().Item("Style").ToString = "New" Then
            gobjDataColl.txtNewClientEmail = page.SaveData().Item("Email").ToString
        Else
            gobjDataColl.txtCurrClientEmail = page.SaveData().Item("Email").ToString
            gobjDataColl.txtCurrPassword = page.SaveData().Item("Password").ToString
        End If

        ' bolConnectionToWebservice turns True only after a web call succeeds, so after a failed
        ' call it stays False while bolLoginError may be True.
        gobjDataColl.bolLoginError = False
        gobjDataColl.bolConnectionToWebservice = False

        Dim objPublicMethods As New PublicMethods
        Dim objWSRegistrationIDVerify As New CYVETOWebService.Registration

        Dim objWSCredential As New System.Net.NetworkCredential("<username>", "<password>", "CYVETO2000")

        objWSRegistrationIDVerify.Url = objPublicMethods.WebserviceURL()
        objWSRegistrationIDVerify.Credentials = objWSCredential

        If gobjDataColl.txtNewClientEmail = "" Then

            Dim intClientID As Integer = 0
            Dim bolUnexistingID As Boolean = False

            Dim MyFormWorking As New FormWorking

            MyFormWorking.Show()
            MyFormWorking.Refresh()
            ' If the call throws, intClientID stays 0 and the attempt is handled as a failed login
            ' after the error is traced.
            Try
                intClientID = objWSRegistrationIDVerify.ClientContactLoginSelect(gobjDataColl.txtCurrClientEmail, gobjDataColl.txtCurrPassword, "", "", "Login though CYVETO Registration")
                gobjDataColl.bolConnectionToWebservice = True
            Catch ex As Exception
                ' The switch level comes from configuration, so the message is written only when
                ' it is set to Error or higher.
                Dim traceSwitch As New TraceSwitch("myTraceSwitch", "Will get value from config file if it exists") 'Ensure value is "Error"
                Trace.WriteLineIf(traceSwitch.TraceError, "Error occured in frmWizard.ProcessPage4 when attempting to access the webservice for login at " & Now.ToString & ": " & ex.Message)
            End Try
            MyFormWorking.Close()

            If intClientID = 0 Then
                gobjDataColl.bolLoginError = True
                ' UpdateUI runs on the cached page 4 instance, which ShowPage(4) then puts back
                ' with its error shown.
                page.UpdateUI()
                ShowPage(4)
            Else
                ' This call is outside any Try, so an exception here leaves the Next handler
                ' without changing the page.
                Dim objClientWS As CYVETOWebService.clsContactFullDetails = objWSRegistrationIDVerify.ClientDetail(intClientID)

                gobjDataColl.txtClientContactID = intClientID
                gobjDataColl.txtConcurrency = objClientWS.Concurrency

                ' The login password fills both password fields, so the details pages see matching
                ' entries.
                gobjDataColl.TxtPassword = gobjDataColl.txtCurrPassword
                gobjDataColl.TxtReEnter = gobjDataColl.txtCurrPassword

                gobjDataColl.txtFirstName = objClientWS.FirstName.ToString
                gobjDataColl.txtLastName = objClientWS.Surname.ToString
                gobjDataColl.txtCompanyName = objClientWS.CoName.ToString
                gobjDataColl.txtIndustry = objClientWS.Industry.ToString
                gobjDataColl.txtPosition = objClientWS.Position.ToString
                gobjDataColl.txtStreet = objClientWS.Address.ToString
                gobjDataColl.txtSuburb = objClientWS.Suburb.ToString
                gobjDataColl.txtState = objClientWS.State.ToString
                gobjDataColl.txtPostCode = objClientWS.Postcode.ToString
                gobjDataColl.txtCountry = objClientWS.Country.ToString
                gobjDataColl.txtStreet2 = objClientWS.PAddress.ToString
                gobjDataColl.txtSuburb2 = objClientWS.PSuburb.ToString
                gobjDataColl.txtState2 = objClientWS.PState.ToString
                gobjDataColl.txtPostcode2 = objClientWS.PPostcode.ToString
                gobjDataColl.txtCountry2 = objClientWS.PCountry.ToString
                gobjDataColl.txtPhoneWork = objClientWS.PhoneW.ToString
                gobjDataColl.txtFaxWork = objClientWS.FaxW.ToString
                gobjDataColl.txtPhoneHome = objClientWS.PhoneH.ToString
                gobjDataColl.txtFaxHome = objClientWS.FaxH.ToString
                gobjDataColl.txtMobile = objClientWS.PhoneOther.ToString
                gobjDataColl.txtwww = objClientWS.WWW.ToString
                ' These six values are assigned as they come, without ToString.
                gobjDataColl.txtFindUs = objClientWS.ReferredBy
                gobjDataColl.txtSearchEngine = objClientWS.SearchEngine
                gobjDataColl.txtComments = objClientWS.Note
                gobjDataColl.chkNoEmail = objClientWS.OffMailingEmail
                gobjDataColl.chkNoPost = objClientWS.OffMailingPostal
                gobjDataColl.chkNoFax = objClientWS.OffMailingFax

                ShowPage(5)
            End If
        Else

            Dim bolExistingEmail As Boolean = False

            Dim MyFormWorking As New FormWorking

            MyFormWorking.Show()
            MyFormWorking.Refresh()

            Try
                ' If the check throws, bolExistingEmail stays False, so a new client still goes on
                ' to page 5 while bolConnectionToWebservice stays False.
                bolExistingEmail = Convert.ToBoolean(objWSRegistrationIDVerify.ClientEmailExistSelect(gobjDataColl.txtNewClientEmail))
                gobjDataColl.bolConnectionToWebservice = True
            Catch
            End Try
            MyFormWorking.Close()

            If bolExistingEmail Then
                gobjDataColl.bolLoginError = True
                page.UpdateUI()
                ShowPage(4)
            Else
                ShowPage(5)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The confirmation and closing happen only when both the XML file is created again and the
    ''' registry keys are cleared; the hidden-file result is not part of that test.
    ''' </summary>
    Private Sub lblUnregester_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblUnregester.DoubleClick

        Dim MyPublicMethods As New PublicMethods

        Dim bolHiddenRegistrationInfo As Boolean = MyPublicMethods.ClearFromHiddenXMLRegistrationFile

        If System.IO.File.Exists(gstrXMLFileLocation) Then System.IO.File.Delete(gstrXMLFileLocation)

        Dim bolXmlRegistrationFile As Boolean = MyPublicMethods.CreateXMLRegistrationFile()
        Dim bolRegistryKeys As Boolean = MyPublicMethods.ClearRegistryKeys

        If bolXmlRegistrationFile And bolRegistryKeys Then
            MessageBox.Show("Product is Unregistered.", "Confirmation", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Opens the privacy policy through a new frmPrivacy.
    ''' </summary>
    Private Sub lklPrivacy_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lklPrivacy.LinkClicked
        Dim frm As New frmPrivacy()
        frm.ShowPolicy()
    End Sub

#End Region

#Region " General class variables "

    ''' <summary>
    ''' Holds the page currently displayed; as an Object, its Valid, SaveData and per-page calls are
    ''' bound at run time.
    ''' </summary>
    Dim ctlPage As Object
    ''' <summary>
    ''' Set only by ShowPage, and read by Next and Previous to choose the following page.
    ''' </summary>
    Dim intCurrentPage As Integer

#End Region

#Region " Public class variables "

    ''' <summary>
    ''' Caches each page control built so far, keyed by its page number as a string, "0" to "10".
    ''' </summary>
    Public Pages As New Hashtable

#End Region

End Class
