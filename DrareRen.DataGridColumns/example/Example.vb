''' <summary>
''' Shows the frmDG lookup over a small table of countries and prints the row it gives back.
''' </summary>
Module Example

  Sub Main()
    Dim t As New DataTable("Countries")
    t.Columns.Add("Code")
    t.Columns.Add("Name")
    t.Rows.Add("AU", "Australia")
    t.Rows.Add("NZ", "New Zealand")
    t.Rows.Add("FJ", "Fiji")
    t.Rows.Add("PG", "Papua New Guinea")

    Dim frm As New DrareRen.DataGridColumns.frmDG
    frm.Tbl = t
    frm.ValueMember = "Code"
    frm.DisplayMember = "Name"
    frm.StartRow = 1
    frm.ShowDialog()
    Console.WriteLine("ReturnRow: " & frm.ReturnRow & " (" & t.Rows(frm.ReturnRow)("Name") & ")")
  End Sub

End Module
