''' <summary>
''' Page 7: the price in the chosen currency with GST, and how the client pays. Each control is
''' named as its key in SaveData.
''' </summary>
Friend Class ctl07Payment
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        cboPaymentType.SelectedIndex = 0
    End Sub

    Public Function SaveData() As Collection
        SaveData = New Collection
        For Each ctl As Control In Controls
            If TypeOf ctl Is TextBox Or TypeOf ctl Is ComboBox Then SaveData.Add(ctl.Text.Trim, ctl.Name)
        Next
    End Function

    ''' <summary>
    ''' A credit card needs its name, number and expiry date.
    ''' </summary>
    Public Function Valid() As Boolean
        lblError.Text = ""
        If cboPaymentType.Text = "Credit Card" Then
            For Each txt As TextBox In New TextBox() {TxtCardName, txtCardNo, txtExpiryDate}
                If txt.Text.Trim = "" Then lblError.Text = "Please fill in the name on the card, its number and its expiry date."
            Next
        End If
        Valid = lblError.Text = ""
    End Function

    ''' <summary>
    ''' Asks the registration server for the product's price in the currency chosen on page 6 and
    ''' shows it with GST added. A price of 0 or a failed call shows that no price is known.
    ''' </summary>
    Public Sub UpdateProductPrice()
        Dim dblPrice As Double = 0
        Try
            Dim objWS As New CYVETOWebService.Registration
            dblPrice = objWS.ProductPriceSelect(gobjDataColl.txtProductName, gobjDataColl.txtProductVersion, gobjDataColl.cboCurrency)
        Catch
        End Try

        If dblPrice > 0 Then
            lblPrice.Text = String.Format("Price: {0} {1:0.00} + GST {2:0.00} = {0} {3:0.00}", gobjDataColl.cboCurrency, dblPrice, dblPrice * gdblGSTPercent, dblPrice * (1 + gdblGSTPercent))
        Else
            lblPrice.Text = "The price could not be obtained from the registration server. It will be confirmed with your order."
        End If
    End Sub

    Private Sub ctl07Payment_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtComments.Text = gobjDataColl.txtComments
    End Sub

End Class
