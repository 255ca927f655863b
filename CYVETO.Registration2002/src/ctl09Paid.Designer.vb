<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ctl09Paid
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblNote As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(456, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Thank you for your order"
        '
        'lblNote
        '
        Me.lblNote.Location = New System.Drawing.Point(8, 40)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(456, 120)
        Me.lblNote.TabIndex = 1
        Me.lblNote.Text = "Your registration key will be sent to you once your payment is received. Then choose Register and enter the key."
        '
        'ctl09Paid
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.Label1)
        Me.Name = "ctl09Paid"
        Me.Size = New System.Drawing.Size(472, 368)
        Me.ResumeLayout(False)

    End Sub

End Class
