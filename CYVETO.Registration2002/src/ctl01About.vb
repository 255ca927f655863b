' Shows the product's name, version, feature list and registration state, either as an About
' screen opened from the main form or as the start-up registration page. On load it reads shared
' state from gobjDataColl, resets and then overrides the parent frmWizard's navigation buttons
' according to bolAboutScreen and strIsRegistered, and fills the labels to match. SaveData and
' Valid give the wizard this page's data and validity; this page supplies no data and always
' passes. The link labels start external browser processes.
Imports System.Drawing
Imports System.Web
Imports System.Web.Mail

Friend Class ctl01About
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Public Function SaveData() As Collection

        ' An empty collection means this page adds nothing when the wizard gathers page data.
        SaveData = New Collection

    End Function

    Public Function Valid() As Boolean

        ' There is no input to check, so this page never blocks navigation.
        Valid = True

    End Function

    ''' <summary>
    ''' Me.Parent must already be a frmWizard when Load fires, or each CType below throws
    ''' InvalidCastException.
    ''' </summary>
    Private Sub ctl01Intro_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objPublicMethods As New PublicMethods


        Dim strIsRegistered As String = gobjDataColl.strIsRegistered

        ' These defaults show Next and hide Previous; the branches below may hide Next again or
        ' change the text of Next and Accept.
        With CType(Me.Parent, frmWizard)
            .cmdNext.Visible = True
            .cmdNext.Enabled = True
            .cmdNext.Text = "Next >"
            .cmdPrevious.Visible = False
            .cmdPrevious.Enabled = False
            .cmdPrevious.Text = "< Previous"
        End With


        If gobjDataColl.bolAboutScreen = True Then  'if bolAboutScreen is true, then this screen is being called from the main form.
            'Display different strings in the labels
            '......................................
            Me.pnlAbout.Visible = True
            ' Status is matched as exact strings, so in this branch any value other than
            ' "Registered" gets the trial wording and a Register Now button.
            If strIsRegistered <> "Registered" Then
                ' With intNoOfUses 5 and strUsesType "Days" this reads "You have 5 Days
                ' remaining..."; unlike the start-up text, the unit is not lowercased.
                lblNote2.Text = "You have " & gobjDataColl.intNoOfUses & " " & gobjDataColl.strUsesType.ToString() & " remaining to use this software. After that you must register the product."
            Else
                lblNote2.Text = ""
            End If
            lnkDocumentation.Text = "Documentation"
            lnkCYVETOProducts.Text = "CYVETO Products"
            lblNote.Visible = False
            Dim wizard As frmWizard = CType(Me.Parent, frmWizard)
            If strIsRegistered = "Registered" Then
                'Registered user clicked on About Icon
                '.....................................
                wizard.cmdNext.Visible = False
                wizard.cmdNext.Enabled = False
                Me.lblRegisteredTo.Visible = True
                Me.lblRegisteredToTitle.Visible = True
                ' If the registered-to value cannot be read, both labels are hidden so the About
                ' screen still opens.
                Try
                    Me.lblRegisteredTo.Text = objPublicMethods.ReadXMLFile(XMLRowNumber.RegisteredTo)
                Catch objException As Exception
                    Me.lblRegisteredTo.Visible = False
                    Me.lblRegisteredToTitle.Visible = False
                End Try
            Else
                'Unregistered/Trialling user clicked on About Icon
                '.................................................
                wizard.cmdNext.Text = "Register Now"
                lblRegisteredTo.Visible = False
                lblRegisteredToTitle.Visible = False
            End If
            wizard.cmdAccept.Text = "OK"
            wizard.cmdCancel.Visible = False
        Else
            Me.pnlAbout.Visible = False
            ' A status that matches none of the three strings leaves the note labels as they were.
            If strIsRegistered = "Trialling" Then 'Start-up, unregistered user
                lblNote.Visible = True
                lblNote.Text = "This is an unregistered version of  " & gobjDataColl.txtProductName & ". By clicking on the 'Register Later' button, you acknowledge that this software is being used for evaluation purposes only."
                lblNote2.Text = "You have " & gobjDataColl.intNoOfUses & " " & gobjDataColl.strUsesType.ToString().ToLower() & " remaining to use this software. After that you must register the product."
            ElseIf strIsRegistered = "Unregistered" Then
                lblNote.Visible = True
                lblNote.Text = "This product's trial period has expired.  Please register now to use it again, or enter your unlock key if you have one."
                lblNote2.Text = ""
                ' With Accept disabled, the user can only move on through Next, toward
                ' registration or an unlock key.
                CType(Me.Parent, frmWizard).cmdAccept.Enabled = False
            ElseIf strIsRegistered = "Registered" Then
                Me.lblRegisteredTo.Visible = True
                Me.lblRegisteredToTitle.Visible = True
                ' Unlike the About branch, this read has no Try, so a failure here propagates out
                ' of Load.
                lblRegisteredTo.Text = objPublicMethods.ReadXMLFile(XMLRowNumber.RegisteredTo)
                With CType(Me.Parent, frmWizard)
                    .cmdNext.Visible = False
                    .cmdNext.Enabled = False
                    .cmdAccept.Text = "OK"
                    .cmdCancel.Visible = False
                End With
            End If

        End If

        ' The title is built after both branches, so it is set in every case.
        lblRegistration.Text = gobjDataColl.txtProductName & " " & gobjDataColl.txtProductVersion
        If gobjDataColl.bolAboutScreen = False Then
            lblRegistration.Text += " Registration"
        End If
        ' Each "[br]" marker becomes a line break, e.g. "Reports[br]Export" shows on two lines.
        lblFunctionality.Text = Replace(gobjDataColl.txtProductFeatures, "[br]", ControlChars.CrLf)

    End Sub

    Private Sub linkCYVETO_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkCYVETO.LinkClicked
        'Here CYVETO link will go to
        System.Diagnostics.Process.Start("IExplore", "Http://www.softwarevendor.example")
    End Sub

    Private Sub lnkDocumentation_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDocumentation.LinkClicked
        'Here Documentation link will go to
        System.Diagnostics.Process.Start("IExplore", gobjDataColl.strProductDocoLink)
    End Sub

    Private Sub lnkCYVETOProducts_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCYVETOProducts.LinkClicked
        'Here CYVETO Products link will go to
        System.Diagnostics.Process.Start("IExplore", gobjDataColl.strCYVETOProductsLink)
    End Sub
End Class
