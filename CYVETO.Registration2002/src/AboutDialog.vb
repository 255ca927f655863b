' Sets up a log for the registration component and hands a product's About details to the shared
' wizard state. The constructor stores the product name, version, features and links in
' gobjDataColl. ShowAbout then records the current registration status and shows frmWizard
' modally, starting at page 1. The constructor must run before ShowAbout, because the wizard pages
' read those stored fields.
Option Explicit On
Imports CYVETO.Registration2002.[Global]
Imports System.IO

Public Class AboutDialog

    Public Sub New(ByVal strProductName As String, ByVal strProductVersion As String, ByVal strProductFeatures As String, ByVal strProductDocoLink As String, ByVal strCYVETOProductsLink As String)
        Dim objListener As TextWriterTraceListener
        Dim objStream As FileStream
        Dim objSwitch As TraceSwitch

        Try
            ' The log file is appended next to the file in gstrXMLFileLocation, and any exception
            ' during logging setup is caught so the constructor still stores the product details.
            objStream = New FileStream(Path.GetDirectoryName(gstrXMLFileLocation) & "\CaldeVan.log", FileMode.Append)
            objListener = New TextWriterTraceListener(objStream)
            Debug.Listeners.Add(objListener)
            Debug.AutoFlush = True
            objSwitch = New TraceSwitch("myTraceSwitch", "Will get value from config file if it exists")
            Trace.WriteLineIf(objSwitch.TraceInfo, "Created a new instance of the CYVETORegistration dll: " & Now.ToString)
        Catch ex As Exception
        End Try

        ' Add version if it is absent
        If strProductVersion.ToLower.IndexOf("version") < 0 Then
            ' The check ignores case, so "2.1" becomes "Version 2.1" while "version 2.1" is left
            ' as it is.
            strProductVersion = "Version " & strProductVersion
        End If

        gobjDataColl.txtProductName = strProductName
        gobjDataColl.txtProductVersion = strProductVersion
        gobjDataColl.txtProductFeatures = strProductFeatures
        gobjDataColl.strProductDocoLink = strProductDocoLink
        gobjDataColl.strCYVETOProductsLink = strCYVETOProductsLink

    End Sub

    Public Sub ShowAbout()
        gobjDataColl.bolAboutScreen = True
        ' The status string saved here is what the intro page switches on to pick its text and
        ' visible options.
        gobjDataColl.strIsRegistered = New PublicMethods().CheckRegistration()
        Dim frm As New frmWizard
        frm.ShowPage(1)
        frm.ShowDialog()
        frm.Dispose()
    End Sub

End Class
