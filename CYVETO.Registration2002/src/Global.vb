' Holds the registration state and settings shared across the program: one DataCollection
' instance, agreement and usage flags, file names, service endpoints and a GST rate. Three
' read-only properties work out storage locations each time they are read: a data file beside the
' calling assembly, a file under the common program files folder, and a registry subkey. The
' registry path depends on gobjDataColl.txtProductName, so that value must be set before the path
' is read.
Imports System.IO
Imports System.Reflection

Module [Global]
    Public gobjDataColl As New DataCollection
    Public gbolUserAcceptedAgreement As Boolean = True
    Public gbolIncreasedUsersUses As Boolean = True
    Public gOrderFormSaveFileName As String

    Public Const gstrWebServiceURLInternal As String = "http://devserver.example:81/WebService/Contact.asmx"
    Public Const gstrWebServiceURLExternal As String = "http://registration.example/RegistrationWebService/Registration.asmx"

    Public Const gstrWebServiceUserName = "<WEBSERVICE_USERNAME>"
    Public Const gstrWebServicePassword = "<WEBSERVICE_PASSWORD>"
    Public Const gstrWebServiceDomain = "<WEBSERVICE_DOMAIN>"
    Public Const gstrWebsiteIPAddress = "203.0.113.10"
    Public Const gstrWebsitePrivacyPage = "http://www.company.example/company/privacy.aspx"
    ''' <summary>
    ''' Stored as a fraction, so an amount of 100 gives 100 * 0.1 = 10 GST.
    ''' </summary>
    Public Const gdblGSTPercent As Double = 0.1

    Public gfrmEncrypt As Registration
    Public gstrFileName As String
    Public gstrRegVersion As String

    ' ++++++++++++++++++++++++++++++++++++++++++
	'  VERSION NO:   5.2
	'  DATE:         23/07/2002
	'  DESCRIPTION:  Made registry location dynamic - to work with version1
	' ++++++++++++++++++++++++++++++++++++++++++

    Public ReadOnly Property gstrXMLFileLocation() As String
        Get
            Dim objCurrentAssembly As [Assembly]
            ' GetCallingAssembly returns the assembly of the code that reads this property, so the
            ' file path follows the caller's folder.
            objCurrentAssembly = [Assembly].GetCallingAssembly
            Console.WriteLine(objCurrentAssembly.Location)
            Return Path.GetDirectoryName(objCurrentAssembly.Location) & "\common.cyveto"
        End Get
    End Property

    Public ReadOnly Property gstrHiddenFileLocation() As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.CommonProgramFiles) & "\System\indirect32.dll"
        End Get
    End Property

    Public ReadOnly Property gstrRegistryLocation() As String
        Get
            Dim objEncrypt As New PublicMethods()
            ' The subkey name is the Encrypt result of the product name, so it changes whenever
            ' txtProductName changes.
            Dim strProductName As String = objEncrypt.Encrypt(gobjDataColl.txtProductName)
            Return "SOFTWARE\Microsoft\Internet Explorer\Filters\" & strProductName
        End Get
    End Property

    ''' <summary>
    ''' Each name is a fixed position, so renumbering changes which stored value each name selects.
    ''' </summary>
    Public Enum XMLRowNumber
        RegisteredTo = 0
        IsRegistered = 1
        UsesLeft = 2
        DaysLeft = 3
        RegistrationKey = 4
        HasRegisteredOnCYVETODatabase = 5
    End Enum

End Module
