/*
 * Sorts a ListView by the clicked column, flipping between ascending and descending when the same
 * column is clicked again. ControlUtility remembers the last sorted column, and
 * DefaultControlUtility hands out one shared instance. ListViewItemComparer orders items by the
 * text of that column's subitem.
 */
using System;

/// <summary>
/// Summary description for ControlUtility.
/// </summary>
public class ControlUtility
{
	int sortColumn=0;
	static ControlUtility ctlUtl;
	public ControlUtility()
	{
		
	}
	public static ControlUtility DefaultControlUtility
	{
		get
		{
			if (ctlUtl == null)
				ctlUtl = new ControlUtility();
			
			return ctlUtl;
		}
	}


	// Sorting of ListView control
	public void listView_ColumnClick(object sender, 
		System.Windows.Forms.ColumnClickEventArgs e)
	{
		// Figure out the new sorting order.
		System.Windows.Forms.SortOrder sort_order;
		// sortColumn starts at 0, so a first click on column 0 flips the list's current Sorting
		// instead of starting ascending. A click on column 2 after column 0 sorts ascending, and a
		// second click on column 2 sorts descending.
		if (e.Column != sortColumn) 
		{
			// New column. Sort ascending.
			sort_order = System.Windows.Forms.SortOrder.Ascending;
			sortColumn = e.Column;
		} 
		else 
		{
			// See if we were sorting on this column before.
			if (((System.Windows.Forms.ListView)sender).Sorting == System.Windows.Forms.SortOrder.Ascending)
				sort_order = System.Windows.Forms.SortOrder.Descending;
			else
				sort_order = System.Windows.Forms.SortOrder.Ascending;
		}
		((System.Windows.Forms.ListView)sender).Sorting = sort_order;
		// Sort!
		((System.Windows.Forms.ListView)sender).Sort();
		((System.Windows.Forms.ListView)sender).ListViewItemSorter = 
			new ListViewItemComparer(e.Column,((System.Windows.Forms.ListView)sender).Sorting);
		
	}

	}
internal class ListViewItemComparer : System.Collections.IComparer
	{
		private int col;
		private System.Windows.Forms.SortOrder order;
		public ListViewItemComparer()
		{
			col = 0;
			order = System.Windows.Forms.SortOrder.Ascending;
		}
		public ListViewItemComparer(int column, System.Windows.Forms.SortOrder order)
		{
			col = column;
			this.order = order;
		}
		public int Compare(object x, object y) {
			int returnVal= -1;
			// Text is compared as strings, so numbers sort as text: "10" comes before "9". An item
			// with fewer subitems than col throws.
			returnVal = System.String.Compare(((System.Windows.Forms.ListViewItem)x).SubItems[col].Text, 
				((System.Windows.Forms.ListViewItem)y).SubItems[col].Text);

			// Negating reverses the order only for Descending; any other order, including None,
			// sorts ascending.
			if(order == System.Windows.Forms.SortOrder.Descending)
				returnVal *= -1;
			return returnVal;
		}
	}
