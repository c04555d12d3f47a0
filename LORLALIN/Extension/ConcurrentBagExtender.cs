/*
 * Adds every item of a sequence to a ConcurrentBag one Add at a time, so other threads may see
 * part of the batch before it is finished.
 */
namespace LORLALIN.Extension
{
    using System.Collections.Concurrent;
    using System.Collections.Generic;

    public static class ConcurrentBagExtender
    {
        public static void AddRange<T>(this ConcurrentBag<T> @this, IEnumerable<T> items)
        {
            foreach (var item in items)
            {
                @this.Add(item);
            }
        }
    }
}
