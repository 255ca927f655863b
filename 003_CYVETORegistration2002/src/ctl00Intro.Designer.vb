Partial Class ctl00Intro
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

    Friend WithEvents lblRemaining As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlEval As System.Windows.Forms.Panel
    Friend WithEvents pnlRegister As System.Windows.Forms.Panel
    Friend WithEvents ctlRegister1 As System.Windows.Forms.PictureBox
    Friend WithEvents ctlRegister2 As System.Windows.Forms.Label
    Friend WithEvents ctlRegister3 As System.Windows.Forms.Label
    Friend WithEvents ctlEval3 As System.Windows.Forms.Label
    Friend WithEvents ctlEval2 As System.Windows.Forms.Label
    Friend WithEvents ctlEval1 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlQuit As System.Windows.Forms.Panel
    Friend WithEvents ctlQuit3 As System.Windows.Forms.Label
    Friend WithEvents ctlQuit2 As System.Windows.Forms.Label
    Friend WithEvents ctlQuit1 As System.Windows.Forms.PictureBox

End Class
