' Shows a DataTable in a grid as a pop-up row picker and hands back the chosen row's index in that
' table. The caller fills the public fields before showing the form; the Load handler builds one
' table style from them and places the grid on StartRow. While the form is open, a label tracks
' "row of count", and the two buttons swap images on hover. Ok stores the picked row in ReturnRow,
' while Cancel or Escape restores StartRow, so the caller reads ReturnRow only after the form
' closes. The button images come from byte strings that StringImage converts at run time.
Imports System.IO
Imports System.Text

''' -----------------------------------------------------------------------------
''' Class:      frmDG
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' Implements Query Dialog form with Grid & Columns.
''' </summary>
''' -----------------------------------------------------------------------------
''' <summary>
''' Pop-up lookup over Tbl. Callers set the public fields before showing the form and read
''' ReturnRow after it closes.
''' </summary>
Public Class frmDG
  Inherits System.Windows.Forms.Form
  ''' <summary>
  ''' Source rows for the grid; it must be set before Load, because the grid binds to it and both
  ''' Load and btnOk_Click index into it.
  ''' </summary>
  Public Tbl As DataTable
  ''' <summary>
  ''' Column shown in the wide column when allDictionaryColumns is 0; it must name a column of Tbl.
  ''' </summary>
  Public DisplayMember As String
  ''' <summary>
  ''' Column shown first and 30 pixels wide when it differs from DisplayMember; when the two names
  ''' match, only one column is shown.
  ''' </summary>
  Public ValueMember As String
  ''' <summary>
  ''' Row index in Tbl that gets focus on Load; Cancel returns it unchanged.
  ''' </summary>
  Public StartRow As Integer = 0
  Public ReturnRow As Integer = 0
  ''' <summary>
  ''' 0 shows only the ValueMember and DisplayMember columns; any value above 0 shows every column
  ''' of Tbl, and 2 also leaves out the names listed in ChildFields.
  ''' </summary>
  Public allDictionaryColumns As Integer = 0
  ''' <summary>
  ''' Column names to leave out when allDictionaryColumns is 2, read from index 0 up to the first
  ''' empty entry; the array holds 257 slots, indices 0 to 256.
  ''' </summary>
  Public ChildFields(256) As String
  Dim ds As New DataSet


#Region " Windows Form Designer generated code "
  ''' <summary>
  ''' g145, g179, g255 and gEnd are shared pieces that are joined into the four image strings below.
  ''' </summary>
  Dim g145 As String = vbNullChar & vbCr & vbNullChar & Chr(145) & vbNullChar & vbNullChar & _
                       vbNullChar & vbNullChar & vbNullChar & Chr(255) & Chr(255) & Chr(255)
  Dim g179 As String = vbNullChar & vbCr & vbNullChar & Chr(179) & vbNullChar & vbNullChar & _
                       vbNullChar & vbNullChar & vbNullChar & Chr(255) & Chr(255) & Chr(255)
  Dim g255 As String = Chr(255) & Chr(255) & Chr(255) & "!" & Chr(249) & Chr(4) & Chr(1) & vbNullChar & vbNullChar & Chr(3) & vbNullChar & "," & vbNullChar & vbNullChar & vbNullChar & vbNullChar & " " & vbNullChar & vbCr & vbNullChar & vbNullChar & Chr(2)
  Dim gEnd As String = vbNullChar & ";"
  ''' <summary>
  ''' gifC0 and gifO0 are the normal Cancel and Ok images; gifC1 and gifO1 are shown while the mouse
  ''' is over the button.
  ''' </summary>
  Dim gifC0 As String = "GIF89a " & g145 & Chr(255) & vbNullChar & vbNullChar & g255 & " " & Chr(156) & Chr(143) & Chr(169) & Chr(203) & Chr(237) & Chr(15) & Chr(163) & Chr(156) & Chr(20) & vbTab & "a" & "q" & "]" & Chr(215) & Chr(244) & Chr(205) & "\" & Chr(31) & Chr(24) & "j" & "$" & "'" & Chr(158) & Chr(202) & "7" & Chr(170) & "m" & Chr(171) & Chr(198) & Chr(242) & "Q" & vbNullChar & gEnd
  Dim gifC1 As String = "GIF89a " & g179 & Chr(226) & Chr(4) & Chr(27) & Chr(225) & Chr(4) & Chr(28) & Chr(224) & Chr(4) & Chr(29) & Chr(223) & Chr(4) & Chr(30) & Chr(222) & Chr(5) & Chr(31) & Chr(222) & Chr(5) & " " & Chr(206) & Chr(7) & "." & Chr(203) & Chr(7) & "1" & "z" & Chr(138) & Chr(166) & Chr(168) & Chr(184) & Chr(212) & Chr(166) & Chr(182) & Chr(210) & Chr(167) & Chr(183) & Chr(210) & Chr(168) & Chr(184) & Chr(210) & vbNullChar & vbNullChar & vbNullChar & "," & vbNullChar & vbNullChar & vbNullChar & vbNullChar & " " & vbNullChar & vbCr & vbNullChar & vbNullChar & Chr(4) & "L" & Chr(208) & Chr(201) & "I" & Chr(171) & Chr(189) & Chr(184) & Chr(178) & Chr(205) & Chr(251) & "n" & "Y" & Chr(200) & Chr(28) & "C" & "'" & Chr(8) & "]" & Chr(152) & "m" & Chr(4) & Chr(202) & Chr(156) & Chr(203) & Chr(194) & Chr(168) & Chr(226) & "v" & Chr(194) & Chr(139) & Chr(162) & Chr(208) & "+" & Chr(135) & Chr(235) & "3" & Chr(222) & Chr(197) & "w" & Chr(3) & Chr(6) & Chr(133) & Chr(26) & Chr(134) & Chr(129) & Chr(16) & ";" & "q" & Chr(144) & Chr(22) & "F" & Chr(2) & Chr(17) & Chr(211) & vbCr & vbLf & "2" & "h" & Chr(178) & Chr(170) & "`" & Chr(228) & Chr(186) & "Z" & vbLf & Chr(199) & Chr(184) & Chr(209) & Chr(133) & "'" & Chr(155) & Chr(179) & Chr(202) & Chr(195) & "N" & "g" & """" & gEnd
  Dim gifO0 As String = "GIF89a " & g145 & vbNullChar & vbNullChar & Chr(255) & g255 & "%" & Chr(156) & Chr(143) & Chr(169) & Chr(203) & Chr(237) & Chr(15) & Chr(163) & Chr(156) & Chr(20) & Chr(137) & "{" & "D" & "]" & Chr(218) & Chr(244) & Chr(190) & "Y" & Chr(153) & "G" & Chr(134) & Chr(3) & Chr(248) & Chr(157) & "f" & Chr(169) & Chr(158) & Chr(216) & Chr(138) & Chr(150) & "`" & "x" & Chr(197) & Chr(237) & Chr(138) & Chr(231) & "J" & Chr(1) & gEnd
  Dim gifO1 As String = "GIF89a" & Chr(26) & g179 & Chr(21) & Chr(23) & Chr(249) & "2" & "7" & Chr(241) & "z" & Chr(138) & Chr(164) & Chr(168) & Chr(184) & Chr(210) & Chr(169) & Chr(185) & Chr(211) & Chr(172) & Chr(184) & Chr(203) & Chr(171) & Chr(183) & Chr(202) & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & vbNullChar & "," & vbNullChar & vbNullChar & vbNullChar & vbNullChar & Chr(26) & vbNullChar & vbCr & vbNullChar & vbNullChar & Chr(4) & "P" & Chr(208) & Chr(200) & "I" & Chr(171) & Chr(189) & "u" & Chr(232) & ")" & Chr(176) & "7" & "C" & "a" & Chr(20) & Chr(131) & Chr(212) & "}" & "W" & "i" & Chr(16) & Chr(3) & "a" & "t" & Chr(196) & "y" & " " & "h" & Chr(233) & Chr(218) & Chr(221) & "i" & Chr(204) & Chr(245) & vbLf & Chr(174) & Chr(130) & Chr(224) & Chr(132) & Chr(247) & vbTab & Chr(17) & "H" & Chr(192) & "$" & Chr(129) & "X" & Chr(220) & "(" & Chr(5) & "." & Chr(230) & Chr(199) & "%" & Chr(161) & Chr(30) & Chr(11) & "K" & Chr(26) & Chr(170) & "J" & Chr(160) & Chr(250) & "V" & "R" & Chr(15) & Chr(2) & "q" & "(" & Chr(155) & Chr(207) & "Z" & Chr(212) & "x" & Chr(205) & Chr(30) & Chr(151) & Chr(183) & Chr(31) & Chr(209) & "%" & Chr(2) & gEnd

#End Region


  Private Sub frmDG_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Try
      ' A new Image is built for each button, so the hover handlers can dispose the old one
      ' whenever they swap.
      Me.btnCancel.Image = Me.StringImage(gifC0)
      Me.btnOk.Image = Me.StringImage(gifO0)

      With Me.DataGrid1
        .DataSource = Me.Tbl
        .BackgroundColor = Color.Lavender
        .CaptionVisible = False
        .ParentRowsBackColor = Color.Lavender
        .ParentRowsForeColor = Color.SlateBlue
        ' The CurrencyManager for Tbl supplies a property descriptor for each column, which each
        ' DataGridTextBoxColumn needs to bind to its column.
        Dim cm As CurrencyManager = CType(Me.BindingContext(Me.Tbl), CurrencyManager)
        Dim ts As DataGridTableStyle = New DataGridTableStyle

        Dim w As Integer
        If Me.allDictionaryColumns > 0 Then
          'Set some other properties.
          With ts
            ' A table style takes effect only when its MappingName matches the bound list's name,
            ' which for a DataTable is its TableName.
            .MappingName = Me.Tbl.TableName
            .BackColor = Color.White
            .ForeColor = Color.DarkSlateBlue
            .GridLineColor = Color.MediumSlateBlue
            .HeaderBackColor = Color.Lavender
            .HeaderForeColor = Color.MediumSlateBlue
            .AlternatingBackColor = Color.LightGray

            .RowHeaderWidth = 10

            w = Me.Width - .RowHeaderWidth - System.Windows.Forms.SystemInformation.BorderSize.Width - System.Windows.Forms.SystemInformation.VerticalScrollBarWidth - System.Windows.Forms.SystemInformation.Border3DSize.Width - 10
            If w <= 0 Then w = 35

            Dim c As Integer
            With .GridColumnStyles
              Dim dc As DataColumn

              ' Columns are added in Tbl's order, so c counts only the ones kept and indexes the
              ' style that was just added.
              For Each dc In Me.Tbl.Columns
                Dim isOk As Boolean = True
                ' The inner loop stops at the first empty name. For example, with ChildFields
                ' holding "ParentId" and then an empty entry, a column named "ParentId" is left
                ' out and every other column is kept.
                If Me.allDictionaryColumns = 2 And Me.ChildFields(0) <> "" Then
                  Dim i As Integer
                  For i = 0 To Me.ChildFields.Length - 1
                    If Me.ChildFields(i) = "" Then Exit For
                    isOk = (Me.ChildFields(i) <> dc.ColumnName)
                    If isOk = False Then Exit For
                  Next
                End If

                If isOk Then
                  .Add(New DataGridTextBoxColumn(cm.GetItemProperties().Item(dc.ColumnName)))
                  .Item(c).MappingName = dc.ColumnName
                  .Item(c).HeaderText = dc.ColumnName
                  .Item(c).NullText = String.Empty
                  c += 1
                End If
              Next
            End With
          End With
          ' The form is widened to the grid's width plus the border and scroll-bar allowances that
          ' were subtracted earlier.
          Me.Width = .Width + System.Windows.Forms.SystemInformation.BorderSize.Width + _
                     System.Windows.Forms.SystemInformation.VerticalScrollBarWidth + System.Windows.Forms.SystemInformation.Border3DSize.Width + 10

          ' Both buttons are anchored to the right edge: Cancel sits 70 pixels in from it and Ok
          ' 36.
          Me.btnCancel.Left = Me.Width - 70
          Me.btnOk.Left = Me.Width - 36

          ' If the form reaches the right edge of the virtual screen, the buttons move to the left
          ' edge and the label is undocked and placed 5 pixels past Ok so it doesn't overlap them.
          If System.Windows.Forms.SystemInformation.VirtualScreen.Width - Me.Left <= Me.Width Then
            Me.btnCancel.Left = 0
            Me.btnOk.Left = 36
            Me.lbl.Dock = DockStyle.None
            Me.lbl.Left = Me.btnOk.Left + Me.btnOk.Width + 5
          End If

        Else
          'Set some other properties.
          With ts
            .MappingName = Me.Tbl.TableName
            .BackColor = Color.White
            .ForeColor = Color.DarkSlateBlue
            .GridLineColor = Color.MediumSlateBlue
            .HeaderBackColor = Color.Lavender
            .HeaderForeColor = Color.MediumSlateBlue
            .AlternatingBackColor = Color.LightGray

            .RowHeaderWidth = 10

            ' Width left for the data columns. For example, with a form width of 300, border 1,
            ' scroll bar 17 and 3D border 2, w1 is 300-10-1-17-2-10 = 260. Any result of zero or
            ' less falls back to 35.
            Dim w1 As Integer = Me.Width - .RowHeaderWidth - System.Windows.Forms.SystemInformation.BorderSize.Width - _
                                System.Windows.Forms.SystemInformation.VerticalScrollBarWidth - System.Windows.Forms.SystemInformation.Border3DSize.Width - 10
            If w1 <= 0 Then w1 = 35

            With .GridColumnStyles
              'First Load column I suggest: ValueMember Column
              If Me.DisplayMember <> Me.ValueMember Then
                .Add(New DataGridTextBoxColumn(cm.GetItemProperties().Item(Me.ValueMember)))
                .Item(0).MappingName = Me.ValueMember
                .Item(0).HeaderText = Me.ValueMember
                .Item(0).Width = 30
                .Item(0).NullText = String.Empty
              End If

              'Second Load DisplayMember Column column I suggest (sizeing rest of screen)

              .Add(New DataGridTextBoxColumn(cm.GetItemProperties().Item(Me.DisplayMember)))
              ' The index is 0 when only one column exists and 1 when the ValueMember column
              ' precedes it. In the 260 example, a lone column gets 260 and the second column gets
              ' 230, so the two together fill w1.
              .Item(IIf(Me.DisplayMember = Me.ValueMember, 0, 1)).MappingName = Me.DisplayMember
              .Item(IIf(Me.DisplayMember = Me.ValueMember, 0, 1)).HeaderText = Me.DisplayMember
              .Item(IIf(Me.DisplayMember = Me.ValueMember, 0, 1)).Width = w1 - IIf(Me.DisplayMember = Me.ValueMember, 0, 30)
              .Item(IIf(Me.DisplayMember = Me.ValueMember, 0, 1)).NullText = String.Empty
            End With
          End With

          Me.btnCancel.Left = Me.Width - 70
          Me.btnOk.Left = Me.Width - 36
        End If
        ' The style is added after all of its columns exist; the grid was bound to Tbl earlier.
        .TableStyles.Add(ts)
        ' Leaves 20 pixels of the form's height below the grid for the buttons and label.
        .Height = Me.Height - 20
        ' Setting the row here makes it the current row both when the grid first shows and when
        ' the user presses Cancel.
        .CurrentRowIndex = Me.StartRow
      End With
    Catch ex As Exception
    End Try
  End Sub

#Region " Grid management "
  Private Sub DataGrid1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.Enter
    Dim dt As DataTable = CType(Me.DataGrid1.DataSource, DataTable)
    ' CurrentRowIndex is 0-based, so the first of 12 rows shows "1 of 12".
    Me.lbl.Text = (Me.DataGrid1.CurrentRowIndex + 1).ToString & " of " & dt.Rows.Count
    Me.lbl.Refresh()
  End Sub

  ''' <summary>
  ''' Keeps the position label current as the user moves through the grid by keyboard or mouse.
  ''' </summary>
  Private Sub DataGrid1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.CurrentCellChanged
    Try
      Dim dt As DataTable = CType(Me.DataGrid1.DataSource, DataTable)
      Me.lbl.Text = (Me.DataGrid1.CurrentRowIndex + 1).ToString & " of " & dt.Rows.Count
      Me.lbl.Refresh()
    Catch ex As Exception
    End Try
  End Sub

  Private Sub frmDG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
    If e.KeyCode = Keys.Escape Then Me.btnCancel.PerformClick()
  End Sub

  ''' <summary>
  ''' Also handles Escape while the grid itself has the key focus.
  ''' </summary>
  Private Sub DataGrid1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyDown
    If e.KeyCode = Keys.Escape Then Me.btnCancel.PerformClick()
  End Sub

#End Region

#Region " Handle Ok/Cancel "
  ''' <summary>
  ''' Ok ends the form with the selected row's Tbl index in ReturnRow.
  ''' </summary>
  Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
    ' CurrentRowIndex is the row's position in the grid's current view, which a click on a
    ' column heading sorts; the caller gets the row's index in Tbl, as StartRow is.
    Me.ReturnRow = Me.Tbl.Rows.IndexOf(Me.Tbl.DefaultView(Me.DataGrid1.CurrentRowIndex).Row)
    Me.Close()
  End Sub

  Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
    ' Cancel leaves ReturnRow equal to StartRow, so the caller sees no change of selection.
    Me.ReturnRow = Me.StartRow
    Me.Close()
  End Sub

  Private Sub btnOk_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.MouseEnter
    Dim b As Button = CType(sender, Button)
    ' Clearing and repainting first keeps the old image from showing under the new one. Each
    ' image is made anew, so the old one is disposed.
    If Not b.Image Is Nothing Then b.Image.Dispose()
    b.Image = Nothing
    b.Refresh()
    b.Image = Me.StringImage(gifO1)
  End Sub

  ''' <summary>
  ''' Restores the normal Ok image when the mouse leaves, swapping images in the same order as on
  ''' entry.
  ''' </summary>
  Private Sub btnOk_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.MouseLeave
    Dim b As Button = CType(sender, Button)
    If Not b.Image Is Nothing Then b.Image.Dispose()
    b.Image = Nothing
    b.Refresh()
    b.Image = Me.StringImage(gifO0)
  End Sub

  ''' <summary>
  ''' The Cancel hover pair works like the Ok pair, using gifC1 on entry and gifC0 on leave.
  ''' </summary>
  Private Sub btnCancel_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseEnter
    Dim b As Button = CType(sender, Button)
    If Not b.Image Is Nothing Then b.Image.Dispose()
    b.Image = Nothing
    b.Refresh()
    b.Image = Me.StringImage(gifC1)
  End Sub

  Private Sub btnCancel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.MouseLeave
    Dim b As Button = CType(sender, Button)
    If Not b.Image Is Nothing Then b.Image.Dispose()
    b.Image = Nothing
    b.Refresh()
    b.Image = Me.StringImage(gifC0)
  End Sub


  ''' <summary>
  ''' Turns an image string into bytes, one byte per character, and decodes those bytes into an
  ''' Image. The MemoryStream stays open, because Image.FromStream needs its stream for as long as
  ''' the image is used.
  ''' </summary>
  Private Function StringImage(ByVal ImgStr As String) As System.Drawing.Image
    Dim theCharSet As System.Text.Encoding = Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage)
    ' Relies on the ANSI code page that Chr uses turning each Chr value back into the same single byte.
    Dim bytesImage() As Byte = theCharSet.GetBytes(ImgStr.ToCharArray)
    Dim myImage As Image = System.Drawing.Image.FromStream(New System.IO.MemoryStream(bytesImage))
    Return myImage
  End Function

#End Region

End Class
