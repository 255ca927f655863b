''' <summary>
''' Everything the wizard pages share, held once in Global.gobjDataColl. The names follow the
''' page controls that fill them.
''' </summary>
Friend Class DataCollection

    ' Product details given by the calling program
    Public txtProductName As String
    Public txtProductVersion As String
    Public txtProductFeatures As String
    Public strProductDocoLink As String
    Public strCYVETOProductsLink As String

    ' Trial state: "Registered", "Trialling" or "Unregistered"; the days or uses left of the type;
    ' the length a fresh trial starts with
    Public strIsRegistered As String
    Public strUsesType As enumRegisterType
    Public intNoOfUses As Integer
    Public intTrialLength As Integer
    Public bolAboutScreen As Boolean

    ' Registration method (page 2)
    Public cboRegisterBy As String
    Public txtRegBox As String

    ' Client login (page 4) and the web service's answer
    Public txtNewClientEmail As String
    Public txtCurrClientEmail As String
    Public txtCurrPassword As String
    Public bolLoginError As Boolean
    Public bolConnectionToWebservice As Boolean
    Public txtClientContactID As String
    Public txtConcurrency As String

    ' Client details (pages 5 and 6)
    Public txtFirstName As String
    Public txtLastName As String
    Public txtCompanyName As String
    Public txtPosition As String
    Public txtIndustry As String
    Public TxtPassword As String
    Public TxtReEnter As String
    Public txtStreet As String
    Public txtSuburb As String
    Public txtState As String
    Public txtPostCode As String
    Public txtCountry As String
    Public txtStreet2 As String
    Public txtSuburb2 As String
    Public txtState2 As String
    Public txtPostcode2 As String
    Public txtCountry2 As String
    Public txtPhoneWork As String
    Public txtPhoneHome As String
    Public txtMobile As String
    Public txtFaxWork As String
    Public txtFaxHome As String
    Public txtwww As String
    Public txtEmail As String
    Public txtFindUs As String
    Public txtSearchEngine As String
    Public chkNoEmail As Boolean
    Public chkNoPost As Boolean
    Public chkNoFax As Boolean
    Public cboCurrency As String

    ' Payment (page 7)
    Public cboPaymentType As String
    Public TxtCardName As String
    Public txtCardNo As String
    Public txtExpiryDate As String
    Public txtPaymentDetails As String
    Public txtComments As String

End Class
