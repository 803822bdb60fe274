using System;
using System.ComponentModel;
using EnterpriseDT.Net.Ftp;

namespace DesignTimeHelpers
{
    /// <summary>
    /// Some misc IDE-functionality
    /// </summary>
    internal class ComponentLinker
    {
        /// <summary>
        /// Links all components in the container that implement
        /// IFTPComponent together.
        /// This method allows components, in different objects, to 
        /// locate each other when added on the Visual Studio IDE.
        /// </summary>
        /// <param name="site">This control's designer site</param>
        /// <param name="component">the component being placed on <c>site</c></param>
        public static void LinkSiblingComponents(ISite site, IFTPComponent component)
        {
            // If site is not null, the control is either in design mode on the forms designer
            // or sited in a non-visual component tray, such as those displayed by the MDIDesigner.
            if (site != null && site.DesignMode && site.Container != null)
            {
                // Loop through all components on the form designer, or in the MDIDesigner
                // component trays.
                foreach (IComponent c in site.Container.Components)
                {
                    // Link every other FTP component in the container to this one.
                    if (c != component && c is IFTPComponent)
                    {
                        ((IFTPComponent) c).LinkComponent(component);
                    }
                }
            }
        }

        /// <summary>
        /// Finds the first component in the site's container that is an
        /// instance of the specified type.
        /// </summary>
        /// <returns>The component found, or null if there is none.</returns>
        public static Component FindComponentOfType(ISite site, Type type)
        {
            // If site is not null, the control is either in design mode on the forms designer
            // or sited in a non-visual component tray, such as those displayed by the MDIDesigner.
            if (site != null && site.Container != null)
            {
                // Loop through all components on the form designer, or in the MDIDesigner
                // component trays.
                foreach (IComponent c in site.Container.Components)
                {
                    // Return the first component of the requested type.
                    if (type.IsInstanceOfType(c))
                    {
                        // The cast throws if a matching component does not derive from Component.
                        return (Component)c;
                    }
                }
            }

            return null;
        }
    }
}
