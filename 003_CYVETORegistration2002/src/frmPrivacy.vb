Imports CYVETO.Registration2002.[Global]

''' <summary>
''' The privacy policy, opened in the browser like the other links of the wizard.
''' </summary>
Friend Class frmPrivacy

    Public Sub ShowPolicy()
        System.Diagnostics.Process.Start(gstrWebsitePrivacyPage)
    End Sub

End Class
