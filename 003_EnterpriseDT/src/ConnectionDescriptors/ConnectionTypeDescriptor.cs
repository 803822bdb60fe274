/*
 * Presents an FTP connection to design-time property tools. Attributes, names, converter, editor
 * and events come from the connection's own type metadata, while the property list and default
 * property come from the properties page. Initialize must run before this descriptor reports any
 * properties or a default. ReleaseDescriptors removes the page's extra behaviour again and empties
 * the property list.
 */
using System;
using System.ComponentModel;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Forms;

namespace ConnectionDescriptors
{
	/// <summary>
	/// Adds additional properties to this component's form.
	/// </summary>
	internal class ConnectionTypeDescriptor : ICustomTypeDescriptor
	{
		private ExFTPConnection connection;
		private FTPConnectionProperties propertiesPage;
		private PropertyDescriptorCollection propDescCollection;
		private PropertyDescriptor def;

		public ConnectionTypeDescriptor()
		{
			propertiesPage = new FTPConnectionProperties();
			// Starts with an empty collection rather than null, so GetProperties returns an empty
			// list until Initialize has run.
			propDescCollection = new PropertyDescriptorCollection(new PropertyDescriptor[0]);
		}

		public void Initialize(ExFTPConnection connection, FTPConnectionProperties propertiesPage)
		{
			this.connection= connection;
			this.propertiesPage= propertiesPage;
			// Order matters: the page's extended behaviour is added before its result properties
			// are read, and the default property is looked up only after that list is filled.
			propertiesPage.AddExtendedBehavior(connection,propertiesPage.GetCurrentItem());
			propDescCollection= propertiesPage.GetResultProperties();
			def= GetDefaultProp();
		}

		/// <summary>
		/// Return this components default property.
		/// </summary>
		private PropertyDescriptor GetDefaultProp()
		{
			// Passing true also finds a DefaultPropertyAttribute declared on a base class; only
			// the first one returned is used.
			object[] objs =  connection.GetType().GetCustomAttributes(typeof(DefaultPropertyAttribute), true);
			DefaultPropertyAttribute attrib = (objs.Length > 0) ? (DefaultPropertyAttribute)objs[0] : null;
			if (attrib != null) 
			{
				string propName = attrib.Name;
				foreach(PropertyDescriptor pd in this.propDescCollection)
				{
					// The name match is exact and case-sensitive. If the attribute names a
					// property that is not in the page's list, the result is null.
					if (pd.Name == propName)
						return pd;
				}
				return null;
			}
			return null;
		}

		/// <summary>
		/// Empty extra props.
		/// </summary>
		public void ReleaseDescriptors()
		{
			this.propertiesPage.RemoveExtendedBehavior();
			// Clears the same collection object that GetProperties hands out, so any caller still
			// holding it sees it empty.
			this.propDescCollection.Clear();
		}

		/// <summary>
		/// Return the extra properties form.
		/// </summary>
		public FTPConnectionProperties Properties
		{
			get 
			{
				return this.propertiesPage;
			}
		}

		/// <summary>
		/// Get the FTP Connection Object
		/// </summary>
		public FTPConnection GetConnection()
		{
			return connection;
		}


		//
		// ICustomTypeDescriptor explicit interface definitions. Most of the
		// methods are simply resolved by the type descriptor of the underlying
		// connection. The default property and the properties are the ones
		// collected from the properties form.
		//
		AttributeCollection ICustomTypeDescriptor.GetAttributes() 
		{
			// The true argument skips the connection's own custom type descriptor and returns the
			// metadata reflected from its type.
			return TypeDescriptor.GetAttributes(this.connection, true);
		}

		string ICustomTypeDescriptor.GetClassName() 
		{
			return TypeDescriptor.GetClassName(this.connection, true);
		}

		string ICustomTypeDescriptor.GetComponentName() 
		{
			return TypeDescriptor.GetComponentName(this.connection, true);
		}

		TypeConverter ICustomTypeDescriptor.GetConverter() 
		{
			return TypeDescriptor.GetConverter(this.connection, true);
		}

		EventDescriptor ICustomTypeDescriptor.GetDefaultEvent() 
		{
			return TypeDescriptor.GetDefaultEvent(this.connection, true);
		}

		PropertyDescriptor ICustomTypeDescriptor.GetDefaultProperty() 
		{
			return this.def;
		}

		object ICustomTypeDescriptor.GetEditor(Type editorBaseType) 
		{
			return TypeDescriptor.GetEditor(this.connection, editorBaseType, true);
		}

		EventDescriptorCollection ICustomTypeDescriptor.GetEvents() 
		{
			return TypeDescriptor.GetEvents(this.connection, true);
		}

		EventDescriptorCollection ICustomTypeDescriptor.GetEvents(Attribute[] attributes) 
		{
			return TypeDescriptor.GetEvents(this.connection, attributes, true);
		}

		PropertyDescriptorCollection ICustomTypeDescriptor.GetProperties() 
		{
			return this.propDescCollection;
		}

		PropertyDescriptorCollection ICustomTypeDescriptor.GetProperties(Attribute[] attributes) 
		{
			// The attribute filter is ignored: the same page-supplied collection is returned
			// whatever attributes are passed.
			return this.propDescCollection; 
		}

		object ICustomTypeDescriptor.GetPropertyOwner(PropertyDescriptor pd) 
		{
			// Every property is owned by the connection, so property values are read from and
			// written to it.
			return this.connection;
		}
	}
}
