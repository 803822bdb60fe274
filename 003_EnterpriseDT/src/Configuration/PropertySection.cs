/*
 * Groups configuration property items under a named section and returns them sorted by the items'
 * own comparison. A section has an internal name used for equality, hashing and ordering. It also
 * has a display name returned by ToString, and a visibility flag that property items check when
 * loading values.
 */
using System;
using System.Collections;
using System.Reflection;
namespace Configuration
{
	[DefaultMember("Item")]
	internal class PropertySection : IComparable
	{
		private string name;
		private string displayName;
		private bool visible;
		private Hashtable items;
		internal PropertySection(string name)
		{
			items = new Hashtable();
			this.name = name;
			displayName = name;
			visible = true;
		}
		internal PropertySection(string name, string displayName, bool visible)
		{
			items = new Hashtable();
			this.name = name;
			this.displayName = displayName;
			this.visible = visible;
		}
		internal string Name
		{
			get
			{
				return name;
			}
			set
			{
				name = value;
			}
		}
		internal string GetDisplayName()
		{
			return displayName;
		}
		internal void SetDisplayName(string value)
		{
			displayName = value;
		}
		internal bool IsVisible()
		{
			return visible;
		}
		internal void SetVisible(bool value)
		{
			visible = value;
		}
		/// <summary>
		/// Copies the stored items into a list and sorts it with PropertyItem.CompareTo.
		/// </summary>
		internal ConfigurationItems.PropertyItem[] GetSortedItems()
		{
			ArrayList list = new ArrayList(items.Values);
			list.Sort();
			return (ConfigurationItems.PropertyItem[])list.ToArray(typeof(ConfigurationItems.PropertyItem));
		}
		internal ConfigurationItems.PropertyItem GetItem(string key)
		{
			// Returns null when no item is stored under the key.
			return (ConfigurationItems.PropertyItem)items[key];
		}
		internal void AddItem(string key, ConfigurationItems.PropertyItem item)
		{
			// Assigning through the indexer replaces any item already under the same key instead
			// of throwing.
			items[key] = item;
		}
		public void RemoveItem(string key)
		{
			items.Remove(key);
		}
		public override int GetHashCode()
		{
			return name.GetHashCode();
		}
		public override bool Equals(object obj)
		{
			return obj is PropertySection && name.Equals(((PropertySection)obj).name);
		}
		public override string ToString()
		{
			return displayName;
		}
		public int CompareTo(object obj)
		{
			// Sections sort by internal name, not by display name.
			return name.CompareTo(((PropertySection)obj).name);
		}
	}
}
