/*
 * Treats a null array and an array of length zero alike as empty.
 */
namespace LORLALIN.Extension
{
    using System;

    public static class ArrayExtender
    {
        public static bool IsNullOrEmpty(Array array)
        {
            return (array == null) || (array.Length == 0);
        }
    }
}
