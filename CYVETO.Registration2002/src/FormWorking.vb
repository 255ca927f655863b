''' <summary>
''' Fixed-size topmost dialog with no buttons; the caller must close it.
''' </summary>
Friend Class FormWorking

    Public Sub New()
        MyBase.New()

        '  DATE:         29/07/2002
        '  DESCRIPTION:  Moved form to top of screen and hid from task bar
        '                Also made form non resizable
        '
        ' ++++++++++++++++++++++++++++++++++++++++++

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

End Class
