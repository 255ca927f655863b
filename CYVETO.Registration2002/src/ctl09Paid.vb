''' <summary>
''' Page 9: the order is placed; the registration key follows the payment. The wizard shows no
''' Next or Previous here.
''' </summary>
Friend Class ctl09Paid
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' This page takes no input.
    ''' </summary>
    Public Function SaveData() As Collection
        SaveData = New Collection
    End Function

    Public Function Valid() As Boolean
        Valid = True
    End Function

End Class
