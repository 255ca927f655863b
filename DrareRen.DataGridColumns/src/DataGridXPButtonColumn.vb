''' -----------------------------------------------------------------------------
''' Class:      DataGridXPButtonColumn
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' DataGrid column style that shows each cell as a button carrying the cell's text. A click on
''' the button calls DataGridButtonAction(MappingName, cell text) on the form that holds the grid.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class DataGridXPButtonColumn
  Inherits DataGridColumnStyle

  ''' <summary>
  ''' Set by SetDataGridInColumn; as a WithEvents field, each assignment moves the MouseUp handler
  ''' to the new grid.
  ''' </summary>
  Private WithEvents grid As DataGrid

#Region " Column style "
  Protected Overrides Sub Abort(ByVal rowNum As Integer)
  End Sub

  ''' <summary>
  ''' The column holds and edits no value, so there is nothing to abort and every commit succeeds.
  ''' </summary>
  Protected Overrides Function Commit(ByVal dataSource As CurrencyManager, ByVal rowNum As Integer) As Boolean
    Return True
  End Function

  ''' <summary>
  ''' A button has nothing to edit: the click is taken from the grid's MouseUp.
  ''' </summary>
  Protected Overloads Overrides Sub Edit(ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal bounds As Rectangle, ByVal [readOnly] As Boolean, ByVal instantText As String, ByVal cellIsVisible As Boolean)
  End Sub

  Protected Overrides Function GetMinimumHeight() As Integer
    Return Me.GetPreferredHeight(Nothing, Nothing)
  End Function

  ''' <summary>
  ''' Default font height plus 6 pixels of room around the text; the minimum height is the same, and
  ''' the preferred width is the column's current width.
  ''' </summary>
  Protected Overrides Function GetPreferredHeight(ByVal g As Graphics, ByVal value As Object) As Integer
    Return Control.DefaultFont.Height + 6
  End Function

  Protected Overrides Function GetPreferredSize(ByVal g As Graphics, ByVal value As Object) As Size
    Return New Size(Me.Width, Me.GetPreferredHeight(g, value))
  End Function

  ''' <summary>
  ''' Both shorter overloads fill in defaults (alignToRight False, the window back brush and the
  ''' control-text fore brush) and end in the seven-argument Paint.
  ''' </summary>
  Protected Overloads Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer)
    Me.Paint(g, bounds, source, rowNum, False)
  End Sub

  Protected Overloads Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal alignToRight As Boolean)
    Me.Paint(g, bounds, source, rowNum, SystemBrushes.Window, SystemBrushes.ControlText, alignToRight)
  End Sub

  Protected Overloads Overrides Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal source As CurrencyManager, ByVal rowNum As Integer, ByVal backBrush As Brush, ByVal foreBrush As Brush, ByVal alignToRight As Boolean)
    ' Background first, then the raised button outline, then the cell text centred on one line
    ' over the button.
    g.FillRectangle(backBrush, bounds)
    ControlPaint.DrawButton(g, bounds, ButtonState.Normal)
    Dim centred As New StringFormat
    centred.Alignment = StringAlignment.Center
    centred.LineAlignment = StringAlignment.Center
    centred.FormatFlags = StringFormatFlags.NoWrap
    g.DrawString(Me.CellText(source, rowNum), Control.DefaultFont, SystemBrushes.ControlText, RectangleF.op_Implicit(bounds), centred)
  End Sub

  Protected Overrides Sub SetDataGridInColumn(ByVal value As DataGrid)
    MyBase.SetDataGridInColumn(value)
    Me.grid = value
  End Sub
#End Region

  Private Function CellText(ByVal source As CurrencyManager, ByVal rowNum As Integer) As String
    Dim value As Object = Me.GetColumnValueAtRow(source, rowNum)
    ' Missing and DBNull values show as the column's NullText.
    If value Is Nothing OrElse IsDBNull(value) Then Return Me.NullText
    Return value.ToString
  End Function

  Private Sub grid_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles grid.MouseUp
    Dim hit As DataGrid.HitTestInfo = Me.grid.HitTest(e.X, e.Y)
    ' Only a hit on a cell of this very column style counts: the column index is looked up in the
    ' table style and compared by reference, so clicks on other columns and on headers are
    ' ignored.
    If hit.Type <> DataGrid.HitTestType.Cell OrElse Me.DataGridTableStyle.GridColumnStyles(hit.Column) IsNot Me Then Exit Sub
    ' The CurrencyManager for the grid's source and member resolves hit.Row to the row the grid
    ' shows there.
    Dim cm As CurrencyManager = CType(Me.grid.BindingContext(Me.grid.DataSource, Me.grid.DataMember), CurrencyManager)
    ' Bound late, as the library cannot know the type of the form that holds the grid.
    Dim frm As Object = Me.grid.FindForm()
    ' The grid must sit on a form with a public DataGridButtonAction(String, String); otherwise
    ' the late-bound call throws at run time.
    frm.DataGridButtonAction(Me.MappingName, Me.CellText(cm, hit.Row))
  End Sub

End Class
