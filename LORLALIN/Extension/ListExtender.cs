/*
 * Extension that treats a null list and a list with no elements alike as empty.
 */
namespace LORLALIN.Extension
{
    using System.Collections.Generic;
    using System.Linq;

    public static class ListExtender
    {
        public static bool IsNullOrEmpty<T>(this IList<T> list)
        {
            return (list == null || !list.Any());
        }
    }
}
