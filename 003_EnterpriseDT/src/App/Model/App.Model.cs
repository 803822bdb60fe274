namespace App.Model {
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Runtime;
    using ChildNodes;

    /// <summary>
    /// Named item with a display name, a visibility flag and child nodes
    /// that are returned sorted.
    /// </summary>
    class SortableNamedItem : IComparable {
        private string name;
        private string displayName;
        private bool visible;
        /// <summary>
        /// Children are keyed by string and hold ChildNode values; Hashtable keeps no order, so
        /// GetChildren sorts.
        /// </summary>
        private Hashtable children = new Hashtable();

        internal SortableNamedItem(string name) {
            this.name = name;
            displayName = name;
            // With only a name, the display name defaults to it and the item is visible.
            visible = true;
        }

        internal SortableNamedItem(
                    string name,
                    string displayName,
                    bool visible) {
            this.name = name;
            this.displayName = displayName;
            this.visible = visible;
        }

        internal string Name {
            get {
                return name;
            }
            set {
                name = value;
            }
        }

        internal string DisplayName {
            get {
                return displayName;
            }
            set {
                displayName = value;
            }
        }

        internal bool Visible {
            get {
                return visible;
            }
            set {
                visible = value;
            }
        }
        
        internal ChildNode[] GetChildren() {
            // Each call sorts a new copy using ChildNode's own comparison and returns a fresh
            // array.
            ArrayList tmp = new ArrayList(children.Values);
            tmp.Sort();
            return (ChildNode[])
                tmp.ToArray(typeof(ChildNode));
        }

        internal ChildNode this[string key] {
            get {
                // A missing key yields null. A null key throws from Hashtable, and setting null
                // stores a null child.
                return (ChildNode)
                    children[key];
            }
            set {
                children[key] = value;
            }
        }
                
        /// <summary>
        /// Generates hash code
        /// </summary>
        /// <returns>hash code</returns>
        public override int GetHashCode() {
            // base hash code on string value used for IComparable
            return name.GetHashCode();
        }
     
        /// <summary>
        /// Determines whether two object instances are equal
        /// </summary>
        /// <param name="obj">the object to compare with this instance</param>
        /// <returns>true iff the two objects are of the same type and contain
        /// the same value</returns>
        public override bool Equals(object obj) {
            // Equality uses name only; two items with different display names but the same name
            // are equal.
            if ((obj is SortableNamedItem) && 
                name.Equals(((SortableNamedItem)obj).name)) {
                return true;
            }
            else
                return false;
        }
                
        /// <summary>
        /// Summarise the object as a string
        /// </summary>
        /// <returns>a one line string</returns>
        public override string ToString() {
            // Display name is shown, while equality, hashing and ordering use name.
            return displayName;
        }
            
        /// <summary>
        /// Comparison, required when these objects are sorted using
        /// ArrayList.sort()
        /// </summary>
        /// <param name="obj">the object to compare with this instance</param>
        /// <returns>less than, equal to or greater than 0 according as to 
        /// whether this object is less than, equal to or greater than the
        /// argument object</returns>
        public int CompareTo(Object obj) {
            // The argument must be a SortableNamedItem or the cast throws; the ordering is
            // culture-sensitive string comparison.
            return name.CompareTo(((SortableNamedItem)obj).name);
        }

    }
}
