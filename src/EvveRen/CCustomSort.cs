using System;
using System.Collections.Generic;
using C1.Win.C1TrueDBGrid;

namespace EvveRen
{
    /// <summary>
    /// Sorting a grid by its column heads: a click on a column's head sorts its view by that
    /// column, ascending, and a second click on the same column sorts it descending; the heads
    /// show which column sorts and which way.
    /// </summary>
    public class CCustomSort : IDisposable
    {
        private string msField = string.Empty;
        private bool mbDescending;

        /// <summary>The DataView sort text ("[Field] ASC" or "[Field] DESC") for a click on the column's head.</summary>
        public string GetSort(C1DisplayColumn oColumn)
        {
            string sField = oColumn.DataColumn.DataField;
            if (string.Equals(sField, msField, StringComparison.OrdinalIgnoreCase))
                mbDescending = !mbDescending;
            else
            {
                msField = sField;
                mbDescending = false;
            }
            return "[" + msField + "] " + (mbDescending ? "DESC" : "ASC");
        }

        /// <summary>Takes a view's sort text and shows it on the column heads.</summary>
        public void SetSort(C1DisplayColumnCollection colColumns, string sSort)
        {
            ReadSort(sSort);
            foreach (C1DisplayColumn oColumn in colColumns)
                oColumn.DataColumn.SortDirection = Direction(oColumn.DataColumn.DataField);
        }

        /// <summary>
        /// As SetSort, for views that sort a column by a companion "&lt;Field&gt;Sort" column: the
        /// visible column's head shows the companion's order.
        /// </summary>
        public void SetSortEx(C1DisplayColumnCollection colColumns, string sSort)
        {
            ReadSort(sSort);
            foreach (C1DisplayColumn oColumn in colColumns)
            {
                SortDirEnum nDirection = Direction(oColumn.DataColumn.DataField);
                if (nDirection == SortDirEnum.None)
                    nDirection = Direction(oColumn.DataColumn.DataField + "Sort");
                oColumn.DataColumn.SortDirection = nDirection;
            }
        }

        private void ReadSort(string sSort)
        {
            msField = string.Empty;
            mbDescending = false;
            if (string.IsNullOrEmpty(sSort))
                return;
            string sFirst = sSort.Split(',')[0].Trim();
            mbDescending = sFirst.EndsWith(" DESC", StringComparison.OrdinalIgnoreCase);
            if (mbDescending || sFirst.EndsWith(" ASC", StringComparison.OrdinalIgnoreCase))
                sFirst = sFirst.Substring(0, sFirst.LastIndexOf(' '));
            msField = sFirst.Trim().TrimStart('[').TrimEnd(']');
        }

        private SortDirEnum Direction(string sField)
        {
            if (msField.Length == 0 || !string.Equals(sField, msField, StringComparison.OrdinalIgnoreCase))
                return SortDirEnum.None;
            return mbDescending ? SortDirEnum.Descending : SortDirEnum.Ascending;
        }

        public void Dispose()
        {
        }
    }
}
