' Shows the wizard's intro page, which offers three choices: register, continue evaluation, or
' quit. Each choice is a panel holding child controls. On load the page hides the wizard's own
' navigation buttons and fits its text and visible panels to gobjDataColl.strIsRegistered. A click
' on a panel or on any of its child controls is passed to frmWizard's Next, Accept or Cancel
' handler. Moving the mouse over a panel highlights it and resets the other two. SaveData and
' Valid give the wizard an empty result and a constant pass.
Imports CYVETO.Registration2002.[Global]


Public Class ctl00Intro

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Returns an empty collection, so this page adds no values when the wizard gathers data.
    ''' </summary>
    Public Function SaveData() As Collection
        Return New Collection
    End Function
    ''' <summary>
    ''' Always returns True, so this page never blocks moving on.
    ''' </summary>
    Public Function Valid() As Boolean

        Return True

    End Function

    ''' <summary>
    ''' This handler is attached to this control's own Load event through Handles MyBase.Load.
    ''' Me.Parent must be a frmWizard, or the CType throws InvalidCastException.
    ''' </summary>
    Private Sub ctl01Intro2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The wizard's buttons are hidden because the three panels drive navigation on this page.
        CType(Me.Parent, frmWizard).cmdNext.Visible = False
        CType(Me.Parent, frmWizard).cmdPrevious.Visible = False
        ' All panels and the evaluation texts are first reset to their defaults, so the Select
        ' Case below only hides or overrides items for each status.
        pnlEval.Visible = True
        pnlRegister.Visible = True
        pnlQuit.Visible = True

        ctlEval2.Text = "Continue evaluation"
        ctlEval3.Text = "If you have not yet decided whether to purchase our product, you may continue your review by choosing this option."
        '----------------------------------------------------------------------
        'depending on the usestype provide the documentation to the user
        '----------------------------------------------------------------------
        lblWelcome.Text = "Thank you for using " & gobjDataColl.txtProductName & ". Unfortunately, this is not a free product."

        ' The comparison is case-sensitive. Any status other than these three strings leaves all
        ' panels visible and lblRemaining unchanged.
        Select Case gobjDataColl.strIsRegistered

            Case "Trialling"
                ' Example: intNoOfUses 5 and strUsesType "Days" produce "5 days remaining".
                lblRemaining.Text = gobjDataColl.intNoOfUses & " " & gobjDataColl.strUsesType.ToString.ToLower & " remaining"
            Case "Unregistered"
                lblRemaining.Text = "This product's trial period has expired."
                ' When the trial has expired, the evaluation choice is removed, leaving only
                ' register and quit.
                pnlEval.Visible = False

            Case "Registered"
                lblRemaining.Text = "This product is registered"
                ' When the product is registered, only the evaluation panel stays, relabelled as a
                ' plain Continue with no description.
                pnlRegister.Visible = False
                pnlQuit.Visible = False
                ctlEval2.Text = "Continue"
                ctlEval3.Text = ""

        End Select

    End Sub

    ''' <summary>
    ''' Choosing register moves the wizard forward as if Next had been pressed.
    ''' </summary>
    Private Sub pnlRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlRegister.Click
        'Call the button click
        CType(Me.Parent, frmWizard).cmdNext_Click(Nothing, EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Entering one panel highlights it and forces the other two back to the normal colour, so at
    ''' most one panel stays highlighted even if a MouseLeave was missed.
    ''' </summary>
    Private Sub pnlRegister_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlRegister.MouseEnter
        pnlRegister.BackColor = Color.Gainsboro
        pnlEval_Leave(Nothing, System.EventArgs.Empty)
        pnlQuit_Leave(Nothing, System.EventArgs.Empty)
    End Sub
    Private Sub pnlRegister_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlRegister.MouseLeave
        pnlRegister.BackColor = Color.WhiteSmoke
    End Sub


    Private Sub pnlEval_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlEval.Click
        ' Choosing to continue evaluating calls the wizard's accept handler.
        CType(Me.Parent, frmWizard).cmdAccept_Click(Nothing, EventArgs.Empty)

    End Sub
    Private Sub pnlEval_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlEval.MouseEnter
        pnlEval.BackColor = Color.Gainsboro
        pnlRegister_Leave(Nothing, System.EventArgs.Empty)
        pnlQuit_Leave(Nothing, System.EventArgs.Empty)
    End Sub
    Private Sub pnlEval_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlEval.MouseLeave
        pnlEval.BackColor = Color.WhiteSmoke
    End Sub


    Private Sub pnlQuit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlQuit.Click
        ' Choosing to quit calls the wizard's cancel handler.
        CType(Me.Parent, frmWizard).cmdCancel_Click(Nothing, EventArgs.Empty)
    End Sub
    Private Sub pnlQuit_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlQuit.MouseEnter
        pnlQuit.BackColor = Color.Gainsboro
        pnlRegister_Leave(Nothing, System.EventArgs.Empty)
        pnlEval_Leave(Nothing, System.EventArgs.Empty)
    End Sub
    Private Sub pnlQuit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlQuit.MouseLeave
        pnlQuit.BackColor = Color.WhiteSmoke
    End Sub

    ''' <summary>
    ''' The child controls would otherwise take clicks and hover events for themselves. These
    ''' handlers forward them to the panel handlers, so the whole panel area acts as one button.
    ''' </summary>
    Private Sub ctlRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlRegister1.Click, ctlRegister2.Click, ctlRegister3.Click
        pnlRegister_Click(Nothing, System.EventArgs.Empty)
    End Sub

    Private Sub ctlRegister_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlRegister1.MouseEnter, ctlRegister2.MouseEnter, ctlRegister3.MouseEnter
        pnlRegister_Enter(Nothing, System.EventArgs.Empty)
    End Sub

    Private Sub ctlRegister_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlRegister1.MouseLeave, ctlRegister2.MouseLeave, ctlRegister3.MouseLeave
        pnlRegister_Leave(Nothing, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Clicks on any evaluation child control are treated as a click on the evaluation panel.
    ''' </summary>
    Private Sub ctlEval_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlEval1.Click, ctlEval2.Click, ctlEval3.Click
        pnlEval_Click(Nothing, System.EventArgs.Empty)
    End Sub

    Private Sub ctlEval_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlEval1.MouseEnter, ctlEval2.MouseEnter, ctlEval3.MouseEnter
        pnlEval_Enter(Nothing, System.EventArgs.Empty)
    End Sub

    Private Sub ctlEval_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlEval1.MouseLeave, ctlEval2.MouseLeave, ctlEval3.MouseLeave
        pnlEval_Leave(Nothing, System.EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Clicks on any quit child control are treated as a click on the quit panel.
    ''' </summary>
    Private Sub ctlQuit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlQuit1.Click, ctlQuit2.Click, ctlQuit3.Click
        pnlQuit_Click(Nothing, System.EventArgs.Empty)
    End Sub

    Private Sub ctlQuit_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlQuit1.MouseEnter, ctlQuit2.MouseEnter, ctlQuit3.MouseEnter
        pnlQuit_Enter(Nothing, System.EventArgs.Empty)
    End Sub

    Private Sub ctlQuit_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlQuit1.MouseLeave, ctlQuit2.MouseLeave, ctlQuit3.MouseLeave
        pnlQuit_Leave(Nothing, System.EventArgs.Empty)
    End Sub


End Class
