using System;
using System.Collections;
using CollectionItems;

namespace TypedObjectCollections
{
    //
    // Summary:
    //     Represents a collection of CollectionItem objects.
    [System.Reflection.DefaultMemberAttribute("Item")]
    internal class ObjectList : IEnumerable, ICloneable
    {
        /// <summary>
        /// Untyped backing store; the public methods reject null so only CollectionItem instances
        /// are added through them.
        /// </summary>
        private ArrayList items;


        public ObjectList()
        {
            items = new ArrayList();
        }

        //
        // Summary:
        //     Initializes a new instance of the collection class by
        //     copying the contents of another list.
        //
        // Parameters:
        //   rootArray:
        //     A list of CollectionItem objects that is used to populate the collection.
        //
        // Exceptions:
        //   System.ArgumentNullException:
        //     rootArray is null.
        internal ObjectList(ArrayList rootArray)
        {
            if (rootArray == null)
            {
                throw new ArgumentNullException();
            }

            // The source list is cloned so later changes to it do not show up here; the clone is
            // shallow, so items are shared.
            this.items = (ArrayList)rootArray.Clone();
                }

        //
        // Summary:
        //     Gets a value indicating whether the collection has a fixed size.
        //
        // Returns:
        //     true if the collection has a fixed size; otherwise, false.
        public bool IsFixedSize()
        {
            return items.IsFixedSize;
        }
        //
        // Summary:
        //     Gets a value indicating whether the collection is read-only.
        //
        // Returns:
        //     true if the collection is read-only; otherwise, false.
        public bool IsReadOnly()
        {
            return items.IsReadOnly;
        }

        //
        // Summary:
        //     Gets or sets the elements at the specified index.
        //
        // Returns:
        //     The element at the specified index.
        //
        // Parameters:
        //   index:
        //     The zero-based index of the element to get or set.
        public CollectionItem GetItem(int index)
        {
            // The cast throws InvalidCastException if a non-CollectionItem reached the list
            // through the cloned constructor argument.
            return (CollectionItem)items[index];
        }
        public void SetItem(int index, CollectionItem value)
        {
            // Null is rejected so every slot written through this class holds an item.
            if (value == null)
            {
                throw new ArgumentNullException();
            }

            items[index] = value;
        }

        //
        // Summary:
        //     Adds a CollectionItem object to the collection.
        //
        // Returns:
        //     The index at which the value has been added.
        //
        // Parameters:
        //   value:
        //     A CollectionItem object to add to the collection.
        //
        // Exceptions:
        //   System.ArgumentNullException:
        //     value is null.
        public int Add(CollectionItem value)
        {
            if (value == null)
            {
                throw new ArgumentNullException();
            }

            // Returns the index of the new element, which equals the previous count.
            return items.Add(value);
        }

        //
        // Summary:
        //     Removes all the CollectionItem objects from the collection.
        public void Clear()
        {
            items.Clear();
        }

        //
        // Summary:
        //     Determines whether the collection contains a specific value.
        //
        // Returns:
        //     true if value is found in the collection; otherwise, false.
        //
        // Parameters:
        //   value:
        //     The CollectionItem object to locate in the collection.
        //
        // Exceptions:
        //   System.ArgumentNullException:
        //     value is null.
        public bool Contains(CollectionItem value)
        {
            if (value == null)
            {
                throw new ArgumentNullException();
            }

            return items.Contains(value);
        }

        //
        // Summary:
        //     Searches for the specified CollectionItem object and returns
        //     the zero-based index of the first occurrence.
        //
        // Returns:
        //     The zero-based index of the first occurrence of value in the collection,
        //     if found; otherwise, -1.
        //
        // Parameters:
        //   value:
        //     The CollectionItem object to locate in the collection.
        //
        // Exceptions:
        //   System.ArgumentNullException:
        //     value is null.
        public int IndexOf(CollectionItem value)
        {
            if (value == null)
            {
                throw new ArgumentNullException();
            }

            return items.IndexOf(value);
        }

        //
        // Summary:
        //     Inserts the specified CollectionItem object into the collection at the
        //     specified index.
        //
        // Parameters:
        //   index:
        //     The zero-based index at which the value should be inserted.
        //
        //   value:
        //     The CollectionItem object to insert.
        //
        // Exceptions:
        //   System.ArgumentNullException:
        //     value is null.
        //
        //   System.ArgumentOutOfRangeException:
        //     index is less than 0, or index is greater than the count of items in the collection.
        public void Insert(int index, CollectionItem value)
        {
            if (value == null)
            {
                throw new ArgumentNullException();
            }

            items.Insert(index, value);
        }

        //
        // Summary:
        //     Removes the first occurrence of a specific CollectionItem object from the
        //     collection.
        //
        // Parameters:
        //   value:
        //     The CollectionItem object to remove from the collection.
        public void Remove(CollectionItem value)
        {
            // Unlike the other members, null is not checked; removing null or a value that is not
            // present does nothing.
            items.Remove(value);
        }

        //
        // Summary:
        //     Removes the CollectionItem object at the specified index of the collection.
        //
        // Parameters:
        //   index:
        //     The zero-based index of the CollectionItem object to remove.
        //
        // Exceptions:
        //   System.ArgumentOutOfRangeException:
        //     index is less than 0, or index is equal to or greater than the count of
        //     items in the collection.
        public void RemoveAt(int index)
        {
            items.RemoveAt(index);
        }

        //
        // Summary:
        //     Gets the number of objects in the collection.
        //
        // Returns:
        //     The number of objects in the collection.
        public int Count()
        {
            return items.Count;
        }

        //
        // Summary:
        //     Gets a value indicating whether collection access is synchronized (thread safe).
        //
        // Returns:
        //     This property is always false.
        public bool IsSynchronized()
        {
            return items.IsSynchronized;
        }

        //
        // Summary:
        //     Gets an object that can be used to synchronize collection access.
        //
        // Returns:
        //     An object that can be used to synchronize collection access.
        public object SyncRoot()
        {
            return items.SyncRoot;
        }

        //
        // Summary:
        //     Copies the entire collection to an System.Array
        //     object, starting at the specified System.Array index.
        //
        // Parameters:
        //   array:
        //     The one-dimensional System.Array that is the destination of the elements copied
        //     from the collection. The System.Array must have zero-based indexing.
        //
        //   index:
        //     The zero-based index in array at which copying begins.
        public void CopyTo(Array array, int index)
        {
            items.CopyTo(array, index);
        }

        //
        // Summary:
        //     Returns an enumerator that iterates through the collection.
        //
        // Returns:
        //     A System.Collections.IEnumerator that iterates through the collection.
        public IEnumerator GetEnumerator()
        {
            return items.GetEnumerator();
        }

        //
        // Summary:
        //     Creates and returns a copy of the collection.
        //
        // Returns:
        //     A shallow copy of the collection.
        public object Clone()
        {
            // Clone goes through the copying constructor, giving a new list that shares the same
            // item objects.
            return new ObjectList(this.items);
        }
    }
}
