<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ctl01About
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblFunctionality As System.Windows.Forms.Label
    Friend WithEvents lblRegistration As System.Windows.Forms.Label
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents lblNote2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents linkCYVETO As System.Windows.Forms.LinkLabel
    Friend WithEvents lblRegisteredTo As System.Windows.Forms.Label
    Friend WithEvents lblFax As System.Windows.Forms.Label
    Friend WithEvents lblPhone As System.Windows.Forms.Label
    Friend WithEvents lblFaxTitle As System.Windows.Forms.Label
    Friend WithEvents lblPhoneTitle As System.Windows.Forms.Label
    Friend WithEvents lnkDocumentation As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkCYVETOProducts As System.Windows.Forms.LinkLabel
    Friend WithEvents lblRegisteredToTitle As System.Windows.Forms.Label
    Friend WithEvents pnlAbout As System.Windows.Forms.Panel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
