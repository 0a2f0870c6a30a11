using System.Collections.Generic;

namespace CyreVan
{
    /// <summary>
    /// Keeps a total record count next to a list.
    /// </summary>
    public static class ListExtension
    {
        /// <summary>
        /// A single static field is shared by every list and every T. The list argument is never
        /// read, so the last value set is what every caller gets.
        /// </summary>
        private static int _cnt;

        public static void setTotalRecordCount<T>(this List<T> list, int value)
        {
            _cnt = value;
        }

        public static int getTotalRecordCount<T>(this List<T> list)
        {
            return _cnt;
        }
    }
}
