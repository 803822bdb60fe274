using System;
using System.Collections;
using System.Reflection;
using ScriptNodes;

namespace ScriptNodeGroups {
  /// <summary>Wrapper around a name, containing the set of
  /// ScriptNode objects associated with it.</summary>
  [DefaultMember("Item")]
  internal class NameVersionPair : IComparable {
    /// <summary>Name of item</summary>
    private string name;

    /// <summary>Storage for name of item</summary>
    private string nameStorage;

    /// <summary>whether this version of this item exists</summary>
    private bool exists;

    /// <summary>ScriptNode objects associated with this name</summary>
    private Hashtable sortedItems;

    /// <summary>Constructor</summary>
    /// <param name="name">the name of the item</param>
    internal NameVersionPair(string name) {
      // Children are keyed by path, so setting an existing path replaces its node instead of
      // adding a duplicate.
      sortedItems = new Hashtable();
      this.name = name;
      this.nameStorage = name;
      this.exists = true;
    }

    /// <summary>Constructor</summary>
    /// <param name="name">the name of the item</param>
    internal NameVersionPair(string name, string nameStorage, bool exists) {
      sortedItems = new Hashtable();
      this.name = name;
      this.nameStorage = nameStorage;
      this.exists = exists;
    }

    /// <summary>Name of item</summary>
    internal string Name {
      get {
        return name;
      }

      set {
        name = value;
      }
    }

    /// <summary>
    /// The display name starts equal to the name in the one-argument constructor but can differ
    /// after SetDisplayName.
    /// </summary>
    internal string GetDisplayName() {
      return nameStorage;
    }

    internal void SetDisplayName(string value) {
      this.nameStorage = value;
    }

    internal bool GetIsEnabled() {
      return exists;
    }

    internal void SetIsEnabled(bool value) {
      this.exists = value;
    }

    /// <summary>ScriptNode objects associated with this name, sorted</summary>
    internal ScriptNode[] GetSortedChildren() {
      // Sorting relies on ScriptNode being comparable; the order of Hashtable values alone is not
      // defined.
      System.Collections.ArrayList items = new ArrayList(sortedItems.Values);
      items.Sort();

      return (ScriptNode[])items.ToArray(typeof(ScriptNode));
    }

    /// <summary>Gets a particular ScriptNode object by path</summary>
    internal ScriptNode GetChild(string path) {
      // An unknown path returns null rather than throwing.
      return (ScriptNode)sortedItems[path];
    }

    /// <summary>Sets a particular ScriptNode object by path</summary>
    internal void SetChild(string path, ScriptNode value) {
      sortedItems[path] = value;
    }

    /// <summary>Deletes a ScriptNode object by path</summary>
    public void RemoveChild(string path) {
      sortedItems.Remove(path);
    }

    /// <summary>Hascode be used in hashing functions</summary>
    public override int GetHashCode() {
      // Hashing, equality and ordering all use name, not the display name, so two pairs with the
      // same name are equal even if their display names differ.
      return name.GetHashCode();
    }

    /// <summary>Equals determines object equality</summary>
    /// <param name="obj">the object in question</param>
    public override bool Equals(object obj) {
      return obj is NameVersionPair && name.Equals(((NameVersionPair)obj).name);
    }

    /// <summary>Converts item to a string</summary>
    /// <returns>the proper case form of the name</returns>
    public override string ToString() {
      return nameStorage;
    }

    /// <summary>Implements</summary>
    /// <code>IComparable</code> interface
    /// <param name="obj">object to compare t</param>
    public int CompareTo(object obj) {
      // Comparison is by name only and throws InvalidCastException if obj is not a
      // NameVersionPair.
      return name.CompareTo(((NameVersionPair)obj).name);
    }
  }
}
