Imports System.Reflection
Imports DrareRen.DataGridColumns

' Windows Forms under Mono draws through libgdiplus, which crashes when two threads draw at once.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FrmDGTests

  Friend Shared Sub Raise(ByVal c As Control, ByVal name As String, ByVal e As EventArgs)
    ' Calls a protected On... handler of Control by reflection, so a test can raise an event
    ' without real input.
    GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {e})
  End Sub

  Private Shared Function Lookup(ByVal mode As Integer, ByVal startRow As Integer) As frmDG
    ' Four rows: Id 0 to 3, Name "Name 0" to "Name 3", ParentId i \ 2, that is 0, 0, 1, 1.
    Dim t As New DataTable("Codes")
    t.Columns.Add("Id", GetType(Integer))
    t.Columns.Add("Name")
    t.Columns.Add("ParentId", GetType(Integer))
    For i As Integer = 0 To 3
      t.Rows.Add(i, "Name " & i, i \ 2)
    Next
    Dim f As New frmDG
    f.Tbl = t
    f.ValueMember = "Id"
    f.DisplayMember = "Name"
    f.allDictionaryColumns = mode
    f.ChildFields(0) = "ParentId"
    f.StartRow = startRow
    ' Show rather than ShowDialog, so the test goes on with the form open.
    f.Show()
    Return f
  End Function

  <Fact>
  Public Sub OkReturnsTheCurrentRow()
    Dim f As frmDG = Lookup(1, 1)
    f.DataGrid1.CurrentRowIndex = 3
    f.btnOk.PerformClick()
    Assert.Equal(3, f.ReturnRow)

    ' A click on the Name heading sorts the rows by name: "Zoe", Tbl's row 0, goes to the bottom.
    f = Lookup(1, 1)
    f.Tbl.Rows(0)("Name") = "Zoe"
    Dim cell As Rectangle = f.DataGrid1.GetCellBounds(0, 1)
    Dim heading As New MouseEventArgs(MouseButtons.Left, 1, cell.X + 5, cell.Y - 5, 0)
    ' Confirms the point 5 pixels above the first Name cell is the header before it is clicked, so
    ' a layout change fails here rather than later.
    Assert.Equal(DataGrid.HitTestType.ColumnHeader, f.DataGrid1.HitTest(heading.X, heading.Y).Type)
    Raise(f.DataGrid1, "OnMouseDown", heading)
    f.DataGrid1.CurrentRowIndex = 3
    Assert.Equal("Zoe", f.DataGrid1(3, 1))
    f.btnOk.PerformClick()
    ' ReturnRow is Tbl's row index, 0, not the position 3 the sort gave that row.
    Assert.Equal(0, f.ReturnRow)
  End Sub

  <Fact>
  Public Sub CancelAndEscapeReturnStartRow()
    Dim f As frmDG = Lookup(1, 1)
    f.DataGrid1.CurrentRowIndex = 3
    f.btnCancel.PerformClick()
    ' Cancel ignores the current row and gives back StartRow.
    Assert.Equal(1, f.ReturnRow)

    f = Lookup(0, 2)
    f.DataGrid1.CurrentRowIndex = 0
    ' Escape in the grid does the same and hides the form.
    Raise(f.DataGrid1, "OnKeyDown", New KeyEventArgs(Keys.Escape))
    Assert.Equal(2, f.ReturnRow)
    Assert.False(f.Visible)
  End Sub

  <Theory>
  <InlineData(0, "Id,Name")>
  <InlineData(1, "Id,Name,ParentId")>
  <InlineData(2, "Id,Name")>
  Public Sub ColumnModesGiveTheirColumnStyles(ByVal mode As Integer, ByVal expected As String)
    ' Modes 0 and 2 show Id and Name only; mode 1 also shows the ParentId child field.
    Dim f As frmDG = Lookup(mode, 0)
    Dim names As New List(Of String)
    For Each c As DataGridColumnStyle In f.DataGrid1.TableStyles("Codes").GridColumnStyles
      names.Add(c.MappingName)
    Next
    Assert.Equal(expected, String.Join(",", names))
    f.Close()
  End Sub

  <Fact>
  Public Sub ButtonsSwapTheirImagesOnHover()
    Dim f As frmDG = Lookup(1, 0)
    Dim normal As Size = f.btnOk.Image.Size
    Raise(f.btnOk, "OnMouseEnter", EventArgs.Empty)
    ' Hover swaps in an image of another size and leaving restores the first, so the test tells
    ' them apart by size.
    Assert.NotEqual(normal, f.btnOk.Image.Size)
    Raise(f.btnOk, "OnMouseLeave", EventArgs.Empty)
    Assert.Equal(normal, f.btnOk.Image.Size)
    Assert.NotNull(f.btnCancel.Image)
    f.Close()
  End Sub

End Class
