Imports DrareRen.DataGridColumns

Public Class DataGridXPButtonColumnTests

  ''' <summary>
  ''' A form that holds a grid, as PreviousLogs does, and records the calls it receives.
  ''' </summary>
  Public Class LogForm
    Inherits Form
    ''' <summary>
    ''' Each call is recorded as mapping name = cell text, e.g. "FileNames=second.xml".
    ''' </summary>
    Public Grid As New DataGrid
    Public Calls As New List(Of String)
    Public Sub DataGridButtonAction(ByVal ColumnMappingName As String, ByVal ColumnValueAtRow As String)
      Calls.Add(ColumnMappingName & "=" & ColumnValueAtRow)
    End Sub
  End Class

  <Fact>
  Public Sub ClickOnACellButtonCallsTheFormWithColumnAndCellText()
    Dim t As New DataTable("Logfile")
    t.Columns.Add("FileNames")
    t.Columns.Add("Status")
    t.Rows.Add("first.xml", "Completed")
    t.Rows.Add("second.xml", "Stopped")
    Dim f As New LogForm
    f.Grid.Dock = DockStyle.Fill
    f.Controls.Add(f.Grid)
    Dim ts As New DataGridTableStyle
    ' The style's MappingName matches the table's name, so the grid uses it: column 0 is the
    ' button column, column 1 a plain text column.
    ts.MappingName = "Logfile"
    Dim col As New DataGridXPButtonColumn
    col.MappingName = "FileNames"
    col.Width = 150
    ts.GridColumnStyles.Add(col)
    ts.GridColumnStyles.Add(New DataGridTextBoxColumn)
    ts.GridColumnStyles(1).MappingName = "Status"
    f.Grid.TableStyles.Add(ts)
    f.Grid.DataSource = t
    f.Show()

    ' Points are (column, row): (0, 1) is the button cell of row 1, and (1, 0) a text cell of row
    ' 0 that must not call the form. Each click is a down and up at the cell's centre.
    For Each cell As Point In New Point() {New Point(0, 1), New Point(1, 0)}
      Dim r As Rectangle = f.Grid.GetCellBounds(cell.Y, cell.X)
      Dim e As New MouseEventArgs(MouseButtons.Left, 1, r.X + r.Width \ 2, r.Y + r.Height \ 2, 0)
      FrmDGTests.Raise(f.Grid, "OnMouseDown", e)
      FrmDGTests.Raise(f.Grid, "OnMouseUp", e)
    Next
    ' Only the button cell called the form, with row 1's file name.
    Assert.Equal(New String() {"FileNames=second.xml"}, f.Calls.ToArray())
    f.Close()
  End Sub

End Class
