Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace CYVETOWebService

    ''' <summary>
    ''' SOAP proxy of the registration web service. Url starts from WebserviceURL and Credentials
    ''' from the web service account in Global; a caller may set other credentials.
    ''' </summary>
    <DebuggerStepThrough(), DesignerCategory("code"), _
     WebServiceBinding(Name:="RegistrationSoap", [Namespace]:="http://tempuri.org/")> _
    Public Class Registration
        Inherits SoapHttpClientProtocol

        ''' <summary>
        ''' Callers build a fresh proxy for each call and wrap both the construction and the call in
        ''' Try, so a bad setting or an unreachable server becomes "no price" in UpdateProductPrice
        ''' or an error message in RefreshForm.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = New PublicMethods().WebserviceURL()
            Me.Credentials = New System.Net.NetworkCredential(gstrWebServiceUserName, gstrWebServicePassword, gstrWebServiceDomain)
        End Sub

        ''' <summary>
        ''' Each attribute gives the SOAPAction and namespaces; with Wrapped literal style the
        ''' parameter names become the request's element names, so renaming a parameter changes the
        ''' message the server reads.
        ''' </summary>
        <SoapDocumentMethod("http://tempuri.org/ClientContactLoginSelect", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function ClientContactLoginSelect(ByVal strEmail As String, ByVal strPassword As String, ByVal strIPAddress As String, ByVal strHostName As String, ByVal strNote As String) As Integer
            ' Invoke serializes the array in its order, which must match the parameter list, and
            ' throws on a SOAP fault or a failed connection instead of returning.
            Dim results() As Object = Me.Invoke("ClientContactLoginSelect", New Object() {strEmail, strPassword, strIPAddress, strHostName, strNote})
            ' results(0) holds the deserialized return value.
            Return CType(results(0), Integer)
        End Function

        <SoapDocumentMethod("http://tempuri.org/ClientDetail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function ClientDetail(ByVal intClientID As Integer) As clsContactFullDetails
            Dim results() As Object = Me.Invoke("ClientDetail", New Object() {intClientID})
            ' The reply is deserialized into a new clsContactFullDetails by the element names of
            ' its public fields.
            Return CType(results(0), clsContactFullDetails)
        End Function

        <SoapDocumentMethod("http://tempuri.org/ClientEmailExistSelect", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function ClientEmailExistSelect(ByVal strEmail As String) As Boolean
            Dim results() As Object = Me.Invoke("ClientEmailExistSelect", New Object() {strEmail})
            ' The server's answer arrives as a Boolean that only needs the cast.
            Return CType(results(0), Boolean)
        End Function

        <SoapDocumentMethod("http://tempuri.org/ProductPriceSelect", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function ProductPriceSelect(ByVal strProductName As String, ByVal strProductVersion As String, ByVal strCurrency As String) As Double
            Dim results() As Object = Me.Invoke("ProductPriceSelect", New Object() {strProductName, strProductVersion, strCurrency})
            ' UpdateProductPrice treats a result of 0 or below as "no price known" and adds GST
            ' only to a positive one.
            Return CType(results(0), Double)
        End Function

        <SoapDocumentMethod("http://tempuri.org/RegistrationOrderInsert", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function RegistrationOrderInsert(ByVal objContact As clsContactFullDetails, ByVal strProductName As String, ByVal strProductVersion As String, ByVal strCurrency As String, ByVal strPaymentType As String, ByVal strCardName As String, ByVal strCardNo As String, ByVal strExpiryDate As String, ByVal strPaymentDetails As String) As Integer
            ' objContact is serialized field by field under the tempuri namespace given by its
            ' XmlType attribute, followed by the product and payment strings in this order.
            Dim results() As Object = Me.Invoke("RegistrationOrderInsert", New Object() {objContact, strProductName, strProductVersion, strCurrency, strPaymentType, strCardName, strCardNo, strExpiryDate, strPaymentDetails})
            ' RefreshForm reads 0 as a refused order and any other number as the order number,
            ' enabling Next only then.
            Return CType(results(0), Integer)
        End Function

        <SoapDocumentMethod("http://tempuri.org/RegistrationIDVerify", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)> _
        Public Function RegistrationIDVerify(ByVal strRegistrationID As String, ByVal strProductName As String, ByVal strProductVersion As String) As String
            Dim results() As Object = Me.Invoke("RegistrationIDVerify", New Object() {strRegistrationID, strProductName, strProductVersion})
            ' The verification answer is returned as the server's string without interpretation
            ' here.
            Return CType(results(0), String)
        End Function

    End Class

    ''' <summary>
    ''' A client contact as the web service sends and takes it.
    ''' </summary>
    <XmlType([Namespace]:="http://tempuri.org/")> _
    Public Class clsContactFullDetails
        ''' <summary>
        ''' XmlSerializer writes each public field as an element of the same name, so renaming one
        ''' changes what the server receives; OrderForm also labels its lines with these names.
        ''' </summary>
        Public ContactID As Integer
        ''' <summary>
        ''' OrderForm leaves out the field named Password by its name, so renaming it would put the
        ''' password into the saved order form.
        ''' </summary>
        Public Concurrency, Email, Password, FirstName, Surname, CoName, Industry, Position As String
        Public Address, Suburb, State, Postcode, Country, PAddress, PSuburb, PState, PPostcode, PCountry As String
        Public PhoneW, FaxW, PhoneH, FaxH, PhoneOther, WWW, ReferredBy, SearchEngine, Note As String
        ''' <summary>
        ''' Contact fills these from the chkNoEmail, chkNoPost and chkNoFax check boxes of page 6.
        ''' </summary>
        Public OffMailingEmail, OffMailingPostal, OffMailingFax As Boolean
    End Class

End Namespace
