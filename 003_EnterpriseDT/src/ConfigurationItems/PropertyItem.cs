/*
 * Describes one configuration property inside a PropertySection: its name, display text,
 * description, visibility and sort position. It is built either from a reflected PropertyInfo and
 * its attributes or from explicit values. LoadValue later binds the item to a target object,
 * creating a PropertyValue only while both the item and its section are visible. CompareTo
 * supplies the ordering that PropertySection.GetSortedItems relies on.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Reflection;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util;
namespace ConfigurationItems
{
	internal class PropertyItem : IComparable
	{
		private Configuration.PropertySection section;
		private string name;
		private string displayName;
		private string description;
		private bool visible;
		private PropertyValues.PropertyValue value;
		/// <summary>
		/// Sort position; -1 means no PropertyOrderAttribute was found, and the item then sorts by
		/// name.
		/// </summary>
		private int order;
		internal PropertyItem(Configuration.PropertySection section, PropertyInfo property)
		{
			visible = true;
			order = -1;
			this.section = section;
			name = property.Name;
			displayName = PrettyName.GetPrettyName(property.Name);
			DescriptionAttribute descriptionAttribute = (DescriptionAttribute)GetAttribute(property, typeof(DescriptionAttribute));
			// Description stays null when the property carries no DescriptionAttribute.
			description = ((descriptionAttribute != null) ? descriptionAttribute.Description : null);
			visible = true;
			PropertyOrderAttribute orderAttribute = (PropertyOrderAttribute)GetAttribute(property, typeof(PropertyOrderAttribute));
			order = ((orderAttribute != null) ? orderAttribute.Order : (-1));
		}
		internal PropertyItem(Configuration.PropertySection section, string name, string displayName, string description, bool visible, int order)
		{
			this.visible = true;
			this.order = -1;
			this.section = section;
			this.name = name;
			this.displayName = displayName;
			this.description = description;
			this.visible = visible;
			this.order = order;
		}
		internal PropertyValues.PropertyValue GetValue()
		{
			return value;
		}
		internal void LoadValue(PropertyInfo property, object target)
		{
			// Hidden items, or items in a hidden section, get a null value, so GetValue returns
			// null for them.
			if (visible && section.IsVisible())
			{
				// All custom attributes, inherited ones included, are passed to PropertyValue as
				// an Attribute array.
				ArrayList arrayList = new ArrayList(property.GetCustomAttributes(inherit: true));
				Attribute[] attributes = (Attribute[])arrayList.ToArray(typeof(Attribute));
				value = new PropertyValues.PropertyValue(this, property, attributes, target);
			}
			else
			{
				value = null;
			}
		}
		internal string Name
		{
			get
			{
				return name;
			}
		}
		internal Configuration.PropertySection GetSection()
		{
			return section;
		}
		internal string GetDisplayName()
		{
			return displayName;
		}
		internal void SetDisplayName(string value)
		{
			displayName = value;
		}
		internal string GetDescription()
		{
			return description;
		}
		internal void SetDescription(string value)
		{
			description = value;
		}
		internal int GetOrder()
		{
			return order;
		}
		internal void SetOrder(int value)
		{
			order = value;
		}
		internal bool IsVisible()
		{
			return visible;
		}
		internal void SetVisible(bool value)
		{
			visible = value;
		}
		public override string ToString()
		{
			return displayName;
		}
		private object GetAttribute(PropertyInfo property, Type attributeType)
		{
			// Returns the first matching attribute, inherited ones included, or null when there is
			// none.
			object[] customAttributes = property.GetCustomAttributes(attributeType, inherit: true);
			if (customAttributes != null && customAttributes.Length > 0)
			{
				return customAttributes[0];
			}
			return null;
		}
		public int CompareTo(object obj)
		{
			PropertyItem other = (PropertyItem)obj;
			// Order decides only when both items have a non-negative order. For example, orders 2
			// and 5 give -1, while order 3 against -1 falls back to comparing names.
			if (GetOrder() >= 0 && other.GetOrder() >= 0)
			{
				if (GetOrder() < other.GetOrder())
				{
					return -1;
				}
				if (GetOrder() > other.GetOrder())
				{
					return 1;
				}
				return 0;
			}
			return Name.CompareTo(other.Name);
		}
	}
}
