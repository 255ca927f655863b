Imports CYVETO.Registration2002.[Global]

''' <summary>
''' The library's start. The calling program gives the trial's type and length and its product
''' details, which AboutDialog keeps, so ShowAbout is the same About box. IsRegistered runs the
''' start-up check and gives the status back encrypted; Decrypt reads it.
''' </summary>
Public Class Registration
    Inherits AboutDialog

    Public Sub New(ByVal intRegisterType As enumRegisterType, ByVal intCount As Integer, ByVal strProductName As String, ByVal strProductVersion As String, ByVal strProductFeatures As String, ByVal strProductDocoLink As String, ByVal strCYVETOProductsLink As String)
        MyBase.New(strProductName, strProductVersion, strProductFeatures, strProductDocoLink, strCYVETOProductsLink)

        gobjDataColl.strUsesType = intRegisterType
        gobjDataColl.intTrialLength = intCount
        gfrmEncrypt = Me
    End Sub

    ''' <summary>
    ''' Unless registered, the wizard opens on the welcome page. Quit gives "Unregistered"; going
    ''' on with a uses trial uses up one use, as Cancel does.
    ''' </summary>
    Public Function IsRegistered() As String
        Dim objPublicMethods As New PublicMethods
        Dim strStatus As String = objPublicMethods.CheckRegistration()

        If strStatus <> "Registered" Then
            gobjDataColl.strIsRegistered = strStatus
            gobjDataColl.bolAboutScreen = False
            gbolUserAcceptedAgreement = False
            gbolIncreasedUsersUses = False

            Dim frm As New frmWizard
            frm.ShowPage(0)
            frm.ShowDialog()

            If objPublicMethods.ReadXMLFile(XMLRowNumber.IsRegistered) = "True" Then
                strStatus = "Registered"
            ElseIf Not gbolUserAcceptedAgreement Then
                strStatus = "Unregistered"
            ElseIf Not gbolIncreasedUsersUses And gobjDataColl.strUsesType = enumRegisterType.Uses Then
                gbolIncreasedUsersUses = True
                objPublicMethods.IncrementNoOfUses()
            End If
        End If

        gobjDataColl.strIsRegistered = strStatus
        Return objPublicMethods.Encrypt(strStatus)
    End Function

    Public Function Decrypt(ByVal strStatus As String, ByVal bytBuffer() As Byte) As String
        Return New PublicMethods().Decrypt(strStatus, bytBuffer)
    End Function

End Class
