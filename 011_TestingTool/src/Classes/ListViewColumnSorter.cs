using System;
using System.Collections;
using System.Windows.Forms;

namespace TestingTool.Classes
{
    /// <summary>
    /// This class is an implementation of the 'IComparer' interface.
    /// </summary>
    public class ListViewColumnSorter : IComparer
    {
        /// <summary>
        /// Case Insensitive comparer object
        /// </summary>
        private readonly CaseInsensitiveComparer objectCompare;

        /// <summary>
        /// Column number to sort on
        /// </summary>
        private int columnToSort;

        /// <summary>
        /// Ascending or Descending
        /// </summary>
        private SortOrder orderOfSort;

        /// <summary>
        /// Class constructor.  Initializes various elements
        /// </summary>
        public ListViewColumnSorter()
        {
            // Initialize the column to '0'
            columnToSort = 0;

            // Initialize the sort order to 'none'
            orderOfSort = SortOrder.None;

            // Initialize the CaseInsensitiveComparer object
            objectCompare = new CaseInsensitiveComparer();
        }

        /// <summary>
        /// Gets or sets the column number that is being sorted
        /// </summary>
        public int SortColumn
        {
            // No range check here; a column past the last subitem fails only once Compare runs.
            get { return columnToSort; }
            set { columnToSort = value; }
        }

        /// <summary>
        /// Gets or sets the order in which to sort (Ascending or Descending)
        /// </summary>
        public SortOrder Order
        {
            get { return orderOfSort; }
            set { orderOfSort = value; }
        }

        /// <summary>
        /// This is the method that is actually doing the comparisons.
        /// </summary>
        /// <param name="x">Object to compare</param>
        /// <param name="y">Object to compare</param>
        /// <returns>Positive when X > Y, Zero when X = Y, Negative when X &lt; Y </returns>
        public int Compare(object x, object y)
        {
            // Cast the objects to be compared to ListViewItem objects
            var listX = (ListViewItem) x;
            // Both casts throw if the sorter is attached to anything but a ListView's items, and
            // SortColumn must be below every item's SubItems count or the indexer throws.
            var listY = (ListViewItem) y;

            // Compare the two items
            int compareResult = objectCompare.Compare(
                listX.SubItems[columnToSort].Text, listY.SubItems[columnToSort].Text);

            // Calculate a correct return value based on the object's sort direction.
            if (orderOfSort == SortOrder.Ascending)
            {
                // Cells compare as case-insensitive text, so a numeric column sorts as strings,
                // e.g. "10" before "9".
                return compareResult;
            }
            if (orderOfSort == SortOrder.Descending)
            {
                // Negating the ascending result gives descending order without a second comparer.
                return -compareResult;
            }
            // With SortOrder.None every pair reports equal, so no column ordering is applied.
            return 0;
        }
    }
}
