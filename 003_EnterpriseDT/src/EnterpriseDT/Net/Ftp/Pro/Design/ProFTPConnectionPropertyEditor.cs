/*
 * Shows a drop-down list of the FTPConnection components in the designer's container, listed by
 * site name with a "(none)" entry. Picking an entry closes the drop-down, and the chosen name is
 * mapped back to its component, or to null for "(none)".
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing.Design;
using EnterpriseDT.Net.Ftp.Pro;

namespace EnterpriseDT.Net.Ftp.Pro.Design
{
	/// <summary>
	/// Provides editing of FTPConnection properties. Displays a combo box
	/// listing FTPConnection instances. You should not need to instantiate
	/// this class directly; it will be set as the property editor for the
	/// ProFTPClient.Connection property.
	/// </summary>
	/// <include file="FTPDocs.xml" path="//Class[@name='ProFTPConnectionPropertyEditor']/CompletedBy/*" />
	public class ProFTPConnectionPropertyEditor : UITypeEditor
	{
		private const string NONE = "(none)";

        public override UITypeEditorEditStyle GetEditStyle (ITypeDescriptorContext Context)
		{
			return UITypeEditorEditStyle.DropDown;
		}

        public void List_SelectedValueChanged (object sender, EventArgs e)
		{
			if (sender is ListBox)
			{
				ListBox list = (ListBox)sender;

				// The editor service is read from Tag, so EditValue must set Tag before showing
				// the list.
				IWindowsFormsEditorService svc = (IWindowsFormsEditorService)list.Tag;
				svc.CloseDropDown();
			}
		}

        public Hashtable GetFTPConnections (object obj)
		{
			IDesignerHost host = (IDesignerHost)obj;
			ComponentCollection components = host.Container.Components;

			Hashtable list = new Hashtable();

			foreach (object o in components)
			{
				if (o is FTPConnection)
					list.Add(((FTPConnection)o).Site.Name, o);
			}

			return list;
		}

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object Value)
		{
			try
			{
				ListBox list = new ListBox();
				list.Sorted = true;
				list.SelectedValueChanged += new System.EventHandler(List_SelectedValueChanged);
				list.BorderStyle = BorderStyle.None;

				// The cast in GetFTPConnections requires this container to be an IDesignerHost.
				Hashtable components = GetFTPConnections(((Component)context.Instance).Container);

				foreach (object key in components.Keys)
				{
					list.Items.Add(key);
				}
				list.Items.Add(NONE);

                list.IntegralHeight = true;
				// Caps the list at 15 rows. For example, with an ItemHeight of 13 it is at most
				// 195 pixels tall, and shorter lists use their preferred height.
				list.Height = Math.Min(list.PreferredHeight, 15 * list.ItemHeight); 

				IWindowsFormsEditorService svc = (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
				list.Tag = svc;
			
				svc.DropDownControl(list);

				// If the drop-down is dismissed with no selection, the original value is kept.
				if (list.SelectedItem != null)
				{
					Value = (((string)list.SelectedItem) != NONE) ? components[list.SelectedItem] : null;
				}
			}
			catch (Exception ex)
			{
				// Any failure is reported, and the incoming value is returned unchanged.
				MessageBox.Show(ex.Message);
			}

			return Value;
		}
	};
}
