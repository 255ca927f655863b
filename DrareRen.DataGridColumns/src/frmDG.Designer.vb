''' -----------------------------------------------------------------------------
''' Class:      frmDG
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Designer for Query Dialog form.
''' </summary>
''' -----------------------------------------------------------------------------
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDG
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then
      If Not (components Is Nothing) Then
        components.Dispose()
      End If
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Me.DataGrid1 = New System.Windows.Forms.DataGrid
    Me.pnl = New System.Windows.Forms.Panel
    Me.btnOk = New System.Windows.Forms.Button
    Me.btnCancel = New System.Windows.Forms.Button
    Me.lbl = New System.Windows.Forms.Label
    CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnl.SuspendLayout()
    Me.SuspendLayout()
    '
    'DataGrid1
    '
    Me.DataGrid1.DataMember = ""
    Me.DataGrid1.Dock = System.Windows.Forms.DockStyle.Top
    Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
    Me.DataGrid1.Name = "DataGrid1"
    Me.DataGrid1.Size = New System.Drawing.Size(292, 230)
    Me.DataGrid1.TabIndex = 0
    '
    'pnl
    '
    Me.pnl.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.pnl.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnOk, Me.btnCancel, Me.lbl})
    Me.pnl.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.pnl.Location = New System.Drawing.Point(0, 230)
    Me.pnl.Name = "pnl"
    Me.pnl.Size = New System.Drawing.Size(292, 20)
    Me.pnl.TabIndex = 4
    '
    'btnOk
    '
    Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.Popup
    Me.btnOk.ForeColor = System.Drawing.SystemColors.Control
    Me.btnOk.Location = New System.Drawing.Point(255, 0)
    Me.btnOk.Name = "btnOk"
    Me.btnOk.Size = New System.Drawing.Size(32, 16)
    Me.btnOk.TabIndex = 6
    '
    'btnCancel
    '
    Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Popup
    Me.btnCancel.ForeColor = System.Drawing.SystemColors.Control
    Me.btnCancel.Location = New System.Drawing.Point(215, 0)
    Me.btnCancel.Name = "btnCancel"
    Me.btnCancel.Size = New System.Drawing.Size(32, 16)
    Me.btnCancel.TabIndex = 5
    '
    'lbl
    '
    Me.lbl.Dock = System.Windows.Forms.DockStyle.Left
    Me.lbl.Name = "lbl"
    Me.lbl.Size = New System.Drawing.Size(152, 16)
    Me.lbl.TabIndex = 4
    '
    'frmDG
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
    Me.ClientSize = New System.Drawing.Size(292, 250)
    Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnl, Me.DataGrid1})
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmDG"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnl.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
  Friend WithEvents lbl As System.Windows.Forms.Label
  Friend WithEvents btnCancel As System.Windows.Forms.Button
  Friend WithEvents pnl As System.Windows.Forms.Panel
  Friend WithEvents btnOk As System.Windows.Forms.Button

End Class
