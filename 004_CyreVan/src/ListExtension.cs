using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace CyreVan
{
    /// <summary>
    /// Keeps a total record count next to a list.
    /// </summary>
    public static class ListExtension
    {
        /// <summary>
        /// Each list keeps its own count for as long as the list lives; a list never given one
        /// reads 0.
        /// </summary>
        private static readonly ConditionalWeakTable<object, StrongBox<int>> _cnt = new ConditionalWeakTable<object, StrongBox<int>>();

        public static void setTotalRecordCount<T>(this List<T> list, int value)
        {
            _cnt.GetValue(list, l => new StrongBox<int>()).Value = value;
        }

        public static int getTotalRecordCount<T>(this List<T> list)
        {
            StrongBox<int> cnt;
            return _cnt.TryGetValue(list, out cnt) ? cnt.Value : 0;
        }
    }
}
