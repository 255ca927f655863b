Imports CYVETO.Registration2002.[Global]

''' <summary>
''' The privacy policy, opened in the browser by name like the other links of the wizard: Mono's
''' shell execute starts no handler for a bare URL.
''' </summary>
Friend Class frmPrivacy

    Public Sub ShowPolicy()
        System.Diagnostics.Process.Start("IExplore", gstrWebsitePrivacyPage)
    End Sub

End Class
