Imports System.Linq
Imports System.Reflection
Imports CYVETO.Registration2002
Imports CYVETO.Registration2002.[Global]
Imports Microsoft.Win32

' The trial's state is global (files, registry key, Global.gobjDataColl): the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test drives the real wizard through Start or Play, then checks the status string and what
''' PublicMethods reads back from the trial's file and registry key.
''' </summary>
Public Class TrialTests

    ''' <summary>
    ''' A registration of a test product with its trial state (file, hidden copy, key) deleted.
    ''' </summary>
    Friend Shared Function NewTrial(ByVal type As enumRegisterType, ByVal count As Integer) As Registration
        ' The feature text separates lines with [br]; the About test expects it shown as a line
        ' break, e.g. "Sends mail" & vbCrLf & "Merges".
        Dim reg As New Registration(type, count, "Trial Test Product", "2.1", "Sends mail[br]Merges", "http://127.0.0.1/doc", "http://127.0.0.1/products")
        ' File.Delete and DeleteSubKeyTree with False raise nothing when the file or key is
        ' already gone, so a first run on a clean machine works too.
        IO.File.Delete(gstrXMLFileLocation)
        IO.File.Delete(gstrHiddenFileLocation)
        Registry.CurrentUser.DeleteSubKeyTree(gstrRegistryLocation, False)
        Return reg
    End Function

    ''' <summary>
    ''' Runs start while a timer plays the user: user acts once on the shown wizard, after the tick
    ''' (a tick that waits on a message box stops the timer); later ticks close other forms.
    ''' </summary>
    Friend Shared Sub Play(ByVal start As Action, ByVal user As Action(Of frmWizard))
        Dim played As Boolean = False
        ' A Windows Forms timer ticks on the UI thread and only while messages are pumped, so its
        ' ticks arrive while start waits on the wizard.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                ' ToArray takes a snapshot first, since closing a form removes it from OpenForms
                ' and would otherwise change the collection during the loop.
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                    If Not f.Visible Then Continue For
                    ' Any other visible form is closed on every tick, so nothing but the wizard
                    ' can keep start waiting.
                    If TypeOf f IsNot frmWizard Then
                        f.Close()
                    ElseIf Not played Then
                        ' played is set before the call is queued, so later ticks leave the wizard
                        ' alone; BeginInvoke runs user after this tick returns, so a dialog that
                        ' user opens does not block inside the Tick handler.
                        played = True
                        f.BeginInvoke(user, f)
                    End If
                Next
            End Sub
        timer.Start()
        Try
            start()
        Finally
            timer.Dispose()
        End Try
        ' Fails when start returned before any tick found a visible wizard, that is when the user
        ' action never ran.
        Assert.True(played)
    End Sub

    Friend Shared Function Start(ByVal reg As Registration, ByVal user As Action(Of frmWizard)) As String
        Dim status As String = Nothing
        ' status is set by the lambda only when start finishes, so Start returns the status the
        ' registration check ends with, such as "Trialling" or "Unregistered".
        Play(Sub() status = reg.Decrypt(reg.IsRegistered(), New Byte(31) {}), user)
        Return status
    End Function

    Private Shared Sub GoOn(ByVal w As frmWizard)
        w.cmdAccept_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Shared Sub Quit(ByVal w As frmWizard)
        w.cmdCancel_Click(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Rewrites the key's encrypted "Date" as the yyyyMMdd of that many days ago. OpenSubKey gives
    ''' Nothing for a missing key, and every call here follows a Start. The asserts show days
    ''' counted from that date on: 10 − 3 leaves 7, then SetDaysBack(7) takes those 7 to 0.
    ''' </summary>
    Private Shared Sub SetDaysBack(ByVal days As Integer)
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(gstrRegistryLocation, True)
            key.SetValue("Date", New PublicMethods().Encrypt(Today.AddDays(-days).ToString("yyyyMMdd")))
        End Using
    End Sub

    <Fact>
    Public Sub DaysTrialCountsDownAndExpires()
        Dim reg As Registration = NewTrial(enumRegisterType.Days, 10)
        Dim intro As ctl00Intro = Nothing
        Dim remaining As String = Nothing
        ' Reads page 0's remaining-days label before accepting, so after each Start remaining
        ' holds the text of that run.
        Dim readAndGoOn As Action(Of frmWizard) = Sub(w)
                                                      intro = w.Pages("0")
                                                      remaining = intro.lblRemaining.Text
                                                      GoOn(w)
                                                  End Sub

        Assert.Equal("Trialling", Start(reg, readAndGoOn))
        Assert.Equal("10 days remaining", remaining)

        SetDaysBack(3)
        Assert.Equal("Trialling", Start(reg, readAndGoOn))
        Assert.Equal("7 days remaining", remaining)

        SetDaysBack(7)
        Dim evalOffered As Boolean = True
        ' Once the days are used up the status is Unregistered and page 0 hides the evaluation
        ' panel, leaving the user only Quit.
        Assert.Equal("Unregistered", Start(reg, Sub(w)
                                                    evalOffered = CType(w.Pages("0"), ctl00Intro).pnlEval.Visible
                                                    Quit(w)
                                                End Sub))
        Assert.False(evalOffered)
    End Sub

    <Fact>
    Public Sub UsesTrialCountsEachStartAndCancelUsesOneUp()
        ' Two uses: the first start takes one, leaving 1; the cancelled start takes the other,
        ' leaving 0; so the third start is refused although the user accepts.
        Dim reg As Registration = NewTrial(enumRegisterType.Uses, 2)
        Dim methods As New PublicMethods

        Assert.Equal("Trialling", Start(reg, AddressOf GoOn))
        Assert.Equal(1, methods.UsesRemaining(enumRegisterType.Uses))

        ' A lost file comes back from the hidden copy, so the count goes on.
        IO.File.Delete(gstrXMLFileLocation)
        Assert.Equal("Unregistered", Start(reg, AddressOf Quit))
        Assert.Equal(0, methods.UsesRemaining(enumRegisterType.Uses))

        Assert.Equal("Unregistered", Start(reg, AddressOf GoOn))
    End Sub

    <Fact>
    Public Sub AboutShowsProductVersionAndWhatRemains()
        Dim reg As Registration = NewTrial(enumRegisterType.Days, 10)
        Dim page As ctl01About = Nothing
        Dim nextText As String = Nothing
        Play(AddressOf reg.ShowAbout, Sub(w)
                                          page = w.Pages("1")
                                          nextText = w.cmdNext.Text
                                          GoOn(w)
                                      End Sub)

        Assert.Equal("Trial Test Product Version 2.1", page.lblRegistration.Text)
        Assert.Equal("Sends mail" & vbCrLf & "Merges", page.lblFunctionality.Text)
        ' The About note writes the unit as "Days", where page 0 writes "days"; each assert
        ' matches its own page's case.
        Assert.Contains("10 Days remaining", page.lblNote2.Text)
        Assert.Equal("Register Now", nextText)
    End Sub

    <Fact>
    Public Sub DoubleClickOnUnregisterTakesTheRegistrationAndLeavesTheTrial()
        Dim reg As Registration = NewTrial(enumRegisterType.Days, 10)
        Dim methods As New PublicMethods
        ' OnDoubleClick is protected, so it is invoked by reflection to raise the label's
        ' DoubleClick as a user's double click would.
        Dim unregister As Action(Of frmWizard) = Sub(w) GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(w.lblUnregester, New Object() {EventArgs.Empty})
        Assert.Equal("Trialling", Start(reg, AddressOf GoOn))
        SetDaysBack(10)

        ' An expired trial stays expired.
        Assert.Equal("Unregistered", Start(reg, unregister))
        ' Unregistering an expired trial gives back no days: the next start still finds 0.
        Assert.Equal("Unregistered", Start(reg, AddressOf GoOn))
        Assert.Equal(0, methods.UsesRemaining(enumRegisterType.Days))

        ' A registered product, with 7 days left when its key was accepted, goes back to them.
        reg = NewTrial(enumRegisterType.Days, 10)
        Assert.Equal("Trialling", Start(reg, AddressOf GoOn))
        SetDaysBack(3)
        Assert.Equal("Trialling", Start(reg, AddressOf GoOn))
        ' The rows ctl10Registered writes when a key is accepted are written directly, so no
        ' server is needed to reach a registered state.
        methods.WriteXMLFile(XMLRowNumber.RegisteredTo, "Ann")
        methods.WriteXMLFile(XMLRowNumber.IsRegistered, "True")
        Play(AddressOf reg.ShowAbout, unregister)
        ' Unregistering clears the owner name and sets the flag to "False"; the next start counts
        ' on from the 7 days left before registration.
        Assert.Equal("False", methods.ReadXMLFile(XMLRowNumber.IsRegistered))
        Assert.Equal("", methods.ReadXMLFile(XMLRowNumber.RegisteredTo))
        Assert.Equal("Trialling", Start(reg, AddressOf GoOn))
        Assert.Equal(7, methods.UsesRemaining(enumRegisterType.Days))
    End Sub

End Class
