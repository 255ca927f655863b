''' <summary>
''' Page 3: shown when the registration server cannot be reached from page 2.
''' </summary>
Friend Class ctl03Connection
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
