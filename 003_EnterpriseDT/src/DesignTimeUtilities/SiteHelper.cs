/*
 * Helps components sited in a designer find each other through their shared container, either by
 * linking FTP components or by looking one up by type.
 */
using System;

namespace DesignTimeUtilities {

    class SiteHelper
    {
public static void LinkComponentsInDesigner(System.ComponentModel.ISite site, EnterpriseDT.Net.Ftp.IFTPComponent component)
		{
			// Outside design mode, or without a container, nothing is linked.
			if (site == null || !site.DesignMode || site.Container == null) return;
			foreach (object o in site.Container.Components) 
				if (o != component && o is EnterpriseDT.Net.Ftp.IFTPComponent) 
					((EnterpriseDT.Net.Ftp.IFTPComponent)o).LinkComponent(component);
		}
public static System.ComponentModel.Component FindComponentOfType(System.ComponentModel.ISite site, Type type)
		{
			if (site == null || site.Container == null) return null;
			// Returns the first match in container order, including subclasses and implementers of
			// type.
			foreach (object o in site.Container.Components)
				if (type.IsInstanceOfType(o))
					return (System.ComponentModel.Component)o;
			return null;
		}
    }
}
