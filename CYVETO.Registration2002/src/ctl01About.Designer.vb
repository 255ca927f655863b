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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblRegistration = New System.Windows.Forms.Label()
        Me.lblFunctionality = New System.Windows.Forms.Label()
        Me.lblRegisteredToTitle = New System.Windows.Forms.Label()
        Me.lblRegisteredTo = New System.Windows.Forms.Label()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.lblNote2 = New System.Windows.Forms.Label()
        Me.pnlAbout = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lnkDocumentation = New System.Windows.Forms.LinkLabel()
        Me.lnkCYVETOProducts = New System.Windows.Forms.LinkLabel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.linkCYVETO = New System.Windows.Forms.LinkLabel()
        Me.lblPhoneTitle = New System.Windows.Forms.Label()
        Me.lblPhone = New System.Windows.Forms.Label()
        Me.lblFaxTitle = New System.Windows.Forms.Label()
        Me.lblFax = New System.Windows.Forms.Label()
        Me.pnlAbout.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(16, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 48)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'lblRegistration
        '
        Me.lblRegistration.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegistration.Location = New System.Drawing.Point(72, 12)
        Me.lblRegistration.Name = "lblRegistration"
        Me.lblRegistration.Size = New System.Drawing.Size(384, 24)
        Me.lblRegistration.TabIndex = 1
        '
        'lblFunctionality
        '
        Me.lblFunctionality.Location = New System.Drawing.Point(72, 40)
        Me.lblFunctionality.Name = "lblFunctionality"
        Me.lblFunctionality.Size = New System.Drawing.Size(384, 100)
        Me.lblFunctionality.TabIndex = 2
        '
        'lblRegisteredToTitle
        '
        Me.lblRegisteredToTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRegisteredToTitle.Location = New System.Drawing.Point(16, 148)
        Me.lblRegisteredToTitle.Name = "lblRegisteredToTitle"
        Me.lblRegisteredToTitle.Size = New System.Drawing.Size(96, 16)
        Me.lblRegisteredToTitle.TabIndex = 3
        Me.lblRegisteredToTitle.Text = "Registered to:"
        '
        'lblRegisteredTo
        '
        Me.lblRegisteredTo.Location = New System.Drawing.Point(112, 148)
        Me.lblRegisteredTo.Name = "lblRegisteredTo"
        Me.lblRegisteredTo.Size = New System.Drawing.Size(344, 16)
        Me.lblRegisteredTo.TabIndex = 4
        '
        'lblNote
        '
        Me.lblNote.Location = New System.Drawing.Point(16, 172)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Size = New System.Drawing.Size(440, 48)
        Me.lblNote.TabIndex = 5
        '
        'lblNote2
        '
        Me.lblNote2.Location = New System.Drawing.Point(16, 224)
        Me.lblNote2.Name = "lblNote2"
        Me.lblNote2.Size = New System.Drawing.Size(440, 32)
        Me.lblNote2.TabIndex = 6
        '
        'pnlAbout
        '
        Me.pnlAbout.Controls.Add(Me.lblFax)
        Me.pnlAbout.Controls.Add(Me.lblFaxTitle)
        Me.pnlAbout.Controls.Add(Me.lblPhone)
        Me.pnlAbout.Controls.Add(Me.lblPhoneTitle)
        Me.pnlAbout.Controls.Add(Me.linkCYVETO)
        Me.pnlAbout.Controls.Add(Me.Label4)
        Me.pnlAbout.Controls.Add(Me.lnkCYVETOProducts)
        Me.pnlAbout.Controls.Add(Me.lnkDocumentation)
        Me.pnlAbout.Controls.Add(Me.Label3)
        Me.pnlAbout.Location = New System.Drawing.Point(16, 260)
        Me.pnlAbout.Name = "pnlAbout"
        Me.pnlAbout.Size = New System.Drawing.Size(440, 100)
        Me.pnlAbout.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(200, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Product information"
        '
        'lnkDocumentation
        '
        Me.lnkDocumentation.Location = New System.Drawing.Point(0, 20)
        Me.lnkDocumentation.Name = "lnkDocumentation"
        Me.lnkDocumentation.Size = New System.Drawing.Size(200, 16)
        Me.lnkDocumentation.TabIndex = 1
        Me.lnkDocumentation.TabStop = True
        '
        'lnkCYVETOProducts
        '
        Me.lnkCYVETOProducts.Location = New System.Drawing.Point(0, 40)
        Me.lnkCYVETOProducts.Name = "lnkCYVETOProducts"
        Me.lnkCYVETOProducts.Size = New System.Drawing.Size(200, 16)
        Me.lnkCYVETOProducts.TabIndex = 2
        Me.lnkCYVETOProducts.TabStop = True
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(224, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(216, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Contact"
        '
        'linkCYVETO
        '
        Me.linkCYVETO.Location = New System.Drawing.Point(224, 20)
        Me.linkCYVETO.Name = "linkCYVETO"
        Me.linkCYVETO.Size = New System.Drawing.Size(216, 16)
        Me.linkCYVETO.TabIndex = 4
        Me.linkCYVETO.TabStop = True
        Me.linkCYVETO.Text = "www.softwarevendor.example"
        '
        'lblPhoneTitle
        '
        Me.lblPhoneTitle.Location = New System.Drawing.Point(224, 40)
        Me.lblPhoneTitle.Name = "lblPhoneTitle"
        Me.lblPhoneTitle.Size = New System.Drawing.Size(48, 16)
        Me.lblPhoneTitle.TabIndex = 5
        Me.lblPhoneTitle.Text = "Phone:"
        '
        'lblPhone
        '
        Me.lblPhone.Location = New System.Drawing.Point(272, 40)
        Me.lblPhone.Name = "lblPhone"
        Me.lblPhone.Size = New System.Drawing.Size(168, 16)
        Me.lblPhone.TabIndex = 6
        '
        'lblFaxTitle
        '
        Me.lblFaxTitle.Location = New System.Drawing.Point(224, 60)
        Me.lblFaxTitle.Name = "lblFaxTitle"
        Me.lblFaxTitle.Size = New System.Drawing.Size(48, 16)
        Me.lblFaxTitle.TabIndex = 7
        Me.lblFaxTitle.Text = "Fax:"
        '
        'lblFax
        '
        Me.lblFax.Location = New System.Drawing.Point(272, 60)
        Me.lblFax.Name = "lblFax"
        Me.lblFax.Size = New System.Drawing.Size(168, 16)
        Me.lblFax.TabIndex = 8
        '
        'ctl01About
        '
        Me.Controls.Add(Me.pnlAbout)
        Me.Controls.Add(Me.lblNote2)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.lblRegisteredTo)
        Me.Controls.Add(Me.lblRegisteredToTitle)
        Me.Controls.Add(Me.lblFunctionality)
        Me.Controls.Add(Me.lblRegistration)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "ctl01About"
        Me.Size = New System.Drawing.Size(472, 368)
        Me.pnlAbout.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
