Imports CYVETO.Registration2002.[Global]
Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Keeps the trial where Global names it: common.cyveto beside the calling program, the hidden
''' copy, and the registry key, which holds the day the days were last counted. Each file holds one
''' table a product, named by the encrypted product name, with one row a value in the order of
''' XMLRowNumber. Every value is stored encrypted.
''' </summary>
Friend Class PublicMethods

    ''' <summary>
    ''' Each byte of the UTF-8 text is mixed with a running key and written as two hex digits, so the
    ''' result also serves as a registry key or file name. Decrypt reverses it.
    ''' </summary>
    Public Function Encrypt(ByVal strText As String) As String
        Dim bytText() As Byte = System.Text.Encoding.UTF8.GetBytes(strText)
        Dim sbResult As New System.Text.StringBuilder
        For i As Integer = 0 To bytText.Length - 1
            sbResult.Append((bytText(i) Xor KeyByte(i)).ToString("X2"))
        Next
        Return sbResult.ToString
    End Function

    ''' <summary>
    ''' The decoded bytes go into bytBuffer, which is replaced by a larger one when it is too short.
    ''' </summary>
    Public Function Decrypt(ByVal strText As String, ByVal bytBuffer() As Byte) As String
        Dim intLength As Integer = strText.Length \ 2
        If bytBuffer Is Nothing OrElse bytBuffer.Length < intLength Then ReDim bytBuffer(intLength - 1)
        For i As Integer = 0 To intLength - 1
            bytBuffer(i) = Convert.ToByte(strText.Substring(i * 2, 2), 16) Xor KeyByte(i)
        Next
        Return System.Text.Encoding.UTF8.GetString(bytBuffer, 0, intLength)
    End Function

    Private Function KeyByte(ByVal intPosition As Integer) As Byte
        Return CByte((intPosition * 37 + 91) And &HFF)
    End Function

    ''' <summary>
    ''' Works out "Registered", "Trialling" or "Unregistered" and the days or uses left. The first
    ''' start makes the file; a lost file comes back from the hidden copy. A days trial loses the
    ''' days passed since the day in the registry key.
    ''' </summary>
    Public Function CheckRegistration() As String
        If ReadTable(gstrXMLFileLocation) Is Nothing Then CreateXMLRegistrationFile()

        If ReadXMLFile(XMLRowNumber.IsRegistered) = "True" Then Return "Registered"

        If gobjDataColl.strUsesType = enumRegisterType.Days Then
            Dim objKey As RegistryKey = Registry.CurrentUser.CreateSubKey(gstrRegistryLocation)
            Dim strDate As String = objKey.GetValue("Date", "")
            If strDate <> "" Then
                Dim intDaysPassed As Integer = Today.Subtract(Date.ParseExact(Decrypt(strDate, Nothing), "yyyyMMdd", Nothing)).Days
                If intDaysPassed < 0 Then intDaysPassed = 0
                WriteXMLFile(XMLRowNumber.DaysLeft, Math.Max(0, UsesRemaining(enumRegisterType.Days) - intDaysPassed))
            End If
            objKey.SetValue("Date", Encrypt(Today.ToString("yyyyMMdd")))
            objKey.Close()
        End If

        gobjDataColl.intNoOfUses = UsesRemaining(gobjDataColl.strUsesType)
        If gobjDataColl.intNoOfUses > 0 Then Return "Trialling"
        Return "Unregistered"
    End Function

    Public Function ReadXMLFile(ByVal intRow As XMLRowNumber) As String
        Return Decrypt(ReadTable(gstrXMLFileLocation).Rows(intRow)(0), Nothing)
    End Function

    ''' <summary>
    ''' Writes the value to common.cyveto and to the hidden copy.
    ''' </summary>
    Public Sub WriteXMLFile(ByVal intRow As XMLRowNumber, ByVal strValue As String)
        Dim tblProduct As DataTable = ReadTable(gstrXMLFileLocation)
        tblProduct.Rows(intRow)(0) = Encrypt(strValue)
        WriteTable(gstrXMLFileLocation, tblProduct)
        WriteTable(gstrHiddenFileLocation, tblProduct)
    End Sub

    Public Function UsesRemaining(ByVal intUsesType As enumRegisterType) As Integer
        If intUsesType = enumRegisterType.Uses Then Return CInt(ReadXMLFile(XMLRowNumber.UsesLeft))
        Return CInt(ReadXMLFile(XMLRowNumber.DaysLeft))
    End Function

    Public Sub IncrementNoOfUses()
        WriteXMLFile(XMLRowNumber.UsesLeft, UsesRemaining(enumRegisterType.Uses) - 1)
    End Sub

    Public Function WebserviceURL() As String
        Return My.Settings.WebserviceURL
    End Function

    ''' <summary>
    ''' Writes the trial that the hidden copy holds back to both files, or, where it holds none, a
    ''' fresh trial of the length the calling program asked for.
    ''' </summary>
    Public Function CreateXMLRegistrationFile() As Boolean
        Try
            Dim tblProduct As DataTable = ReadTable(gstrHiddenFileLocation)
            If tblProduct Is Nothing Then
                tblProduct = New DataTable(TableName)
                tblProduct.Columns.Add("Value")
                For Each strValue As String In New String() {"", "False", gobjDataColl.intTrialLength, gobjDataColl.intTrialLength, "", "False"}
                    tblProduct.Rows.Add(Encrypt(strValue))
                Next
            End If
            WriteTable(gstrXMLFileLocation, tblProduct)
            WriteTable(gstrHiddenFileLocation, tblProduct)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Takes the registration (registered to, the key and the flag) out of the product's values and
    ''' keeps them in the hidden copy, so the days or uses left stay as they were.
    ''' </summary>
    Public Function ClearFromHiddenXMLRegistrationFile() As Boolean
        Try
            Dim tblProduct As DataTable = ReadTable(gstrXMLFileLocation)
            If tblProduct Is Nothing Then tblProduct = ReadTable(gstrHiddenFileLocation)
            If tblProduct IsNot Nothing Then
                tblProduct.Rows(XMLRowNumber.RegisteredTo)(0) = Encrypt("")
                tblProduct.Rows(XMLRowNumber.IsRegistered)(0) = Encrypt("False")
                tblProduct.Rows(XMLRowNumber.RegistrationKey)(0) = Encrypt("")
                WriteTable(gstrHiddenFileLocation, tblProduct)
            End If
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The key holds no part of the registration, only the day the trial's days were last counted:
    ''' it stays, or the days passed since then would never be counted.
    ''' </summary>
    Public Function ClearRegistryKeys() As Boolean
        Return True
    End Function

    Private ReadOnly Property TableName() As String
        Get
            Return "P" & Encrypt(gobjDataColl.txtProductName)
        End Get
    End Property

    Private Function ReadFile(ByVal strFile As String) As DataSet
        Dim dsFile As New DataSet("Registration")
        If File.Exists(strFile) Then dsFile.ReadXml(strFile, XmlReadMode.ReadSchema)
        Return dsFile
    End Function

    ''' <summary>
    ''' This product's table, or Nothing when the file or the table is missing.
    ''' </summary>
    Private Function ReadTable(ByVal strFile As String) As DataTable
        Return ReadFile(strFile).Tables(TableName)
    End Function

    ''' <summary>
    ''' Puts this product's table into the file, keeping the other products' tables.
    ''' </summary>
    Private Sub WriteTable(ByVal strFile As String, ByVal tblProduct As DataTable)
        Dim dsFile As DataSet = ReadFile(strFile)
        If dsFile.Tables.Contains(TableName) Then dsFile.Tables.Remove(TableName)
        dsFile.Tables.Add(tblProduct.Copy)
        Directory.CreateDirectory(Path.GetDirectoryName(strFile))
        dsFile.WriteXml(strFile, XmlWriteMode.WriteSchema)
    End Sub

End Class
