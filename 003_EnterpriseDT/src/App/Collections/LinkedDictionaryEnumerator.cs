/*
 * Enumerates a LinkedDictionary's entries in the order of its keys list, looking up each value in
 * its hash table by key. The enumerator keeps only an index into that list, which starts at -1,
 * before the first key.
 */
namespace App.Collections
{
    internal class LinkedDictionaryEnumerator
        : System.Collections.IDictionaryEnumerator
    {
        private readonly EnterpriseDT.BouncyCastle.Utilities.Collections.LinkedDictionary parent;
        private int position;
        internal LinkedDictionaryEnumerator(EnterpriseDT.BouncyCastle.Utilities.Collections.LinkedDictionary dictionary)
        {
            position = -1;
            parent = dictionary;
        }

        public virtual object Current => Entry;
        public virtual System.Collections.DictionaryEntry Entry 
        {
            get 
            {
                object key = GetCurrentKey();
                return new System.Collections.DictionaryEntry(key, parent.hash[key]);
            }
        }

        public virtual object Key => GetCurrentKey();

        public virtual bool MoveNext()
        {
            // Once the index has run past the last key, it stays there, so later calls keep
            // returning false instead of advancing further.
            if (position >= parent.keys.Count)
            {
                return false;
            }
            return (position = position + 1) < parent.keys.Count;
        }

        public virtual void Reset()
        {
            position = -1;
        }

        public virtual object Value => parent.hash[GetCurrentKey()];

        private object GetCurrentKey()
        {
            // Reading Key, Value or Entry before the first MoveNext, after Reset, or after the end
            // throws.
            if (position < 0 || position >= parent.keys.Count)
            {
                throw new System.InvalidOperationException();
            }
            return parent.keys[position];
        }
    }
}
