/*
 * Wraps an existing IDictionary and exposes it through the same interface with all changes
 * blocked. Reads, lookups, enumeration and copying pass straight to the wrapped dictionary. That
 * dictionary is kept by reference, so changes made later through the original are visible here.
 * Add, Remove, Clear and the indexer setter each throw NotSupportedException.
 */
namespace LORLALIN.Collections.Generic
{
    using System;
    using System.Collections;
    using System.Collections.Generic;

    public class ReadOnlyDictionary<TKey, TValue> : IDictionary<TKey, TValue>
    {
        IDictionary<TKey, TValue> _dictionary;
        /// <summary>
        /// Protected so subclasses can read or replace the wrapped dictionary; a null given to the
        /// constructor is stored as is and only fails once a member uses it.
        /// </summary>
        protected IDictionary<TKey, TValue> Dictionary
        {
            get { return _dictionary; }
            set { _dictionary = value; }
        }
        #region Properties

        public ICollection<TKey> Keys
        {
            get { return Dictionary.Keys; }
        }

        public ICollection<TValue> Values
        {
            get { return Dictionary.Values; }
        }

        /// <summary>
        /// Reading a missing key fails the way the wrapped dictionary's indexer does; writing
        /// always throws, even for a key that already exists.
        /// </summary>
        public TValue this[TKey key]
        {
            get { return Dictionary[key]; }
            set
            {
                throw new NotSupportedException("This dictionary is read-only.");
            }
        }

        public int Count
        {
            get { return Dictionary.Count; }
        }

        /// <summary>
        /// Reports true whatever the wrapped dictionary's own IsReadOnly says.
        /// </summary>
        public bool IsReadOnly
        {
            get { return true; }
        }

        #endregion Properties

        #region Constructors

        public ReadOnlyDictionary(IDictionary<TKey, TValue> dictionary)
        {
            Dictionary = dictionary;
        }

        #endregion Constructors

        #region Methods

        /// <summary>
        /// Every mutating member throws before touching the wrapped dictionary, so a failed call
        /// leaves it unchanged.
        /// </summary>
        public void Add(TKey key, TValue value)
        {
            throw new NotSupportedException("This dictionary is read-only.");
        }

        public void Add(KeyValuePair<TKey, TValue> item)
        {
            throw new NotSupportedException("This dictionary is read-only.");
        }

        public bool ContainsKey(TKey key)
        {
            return Dictionary.ContainsKey(key);
        }

        public bool Contains(KeyValuePair<TKey, TValue> item)
        {
            return Dictionary.Contains(item);
        }

        public bool TryGetValue(TKey key, out TValue value)
        {
            return Dictionary.TryGetValue(key, out value);
        }

        public IEnumerator<KeyValuePair<TKey, TValue>> GetEnumerator()
        {
            return Dictionary.GetEnumerator();
        }

        public void CopyTo(KeyValuePair<TKey, TValue>[] array, int arrayIndex)
        {
            Dictionary.CopyTo(array, arrayIndex);
        }

        public bool Remove(TKey key)
        {
            throw new NotSupportedException("This dictionary is read-only.");
        }

        public bool Remove(KeyValuePair<TKey, TValue> item)
        {
            throw new NotSupportedException("This dictionary is read-only.");
        }

        public void Clear()
        {
            throw new NotSupportedException("This dictionary is read-only.");
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return ((IEnumerable)Dictionary).GetEnumerator();
        }

        #endregion Methods
    }
}
