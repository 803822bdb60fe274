/*
 * Gives a component a minimal site that works without a designer host. It holds the component, its
 * container and a settable name, and always reports DesignMode as false. It answers service
 * requests from two services built once in the constructor: the menu command service made by the
 * overridable factory, and an extender list service that lists no providers. Every other type gets
 * null.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace DesignSiteSupport
{
    internal class DesignSite : global::System.ComponentModel.ISite, IServiceProvider
    {
        /// <summary>
        /// Returns a new zero-length array on each call, so callers that enumerate extender
        /// providers find none instead of null.
        /// </summary>
        private class EmptyExtenderListService : IExtenderListService
        {
            public global::System.ComponentModel.IExtenderProvider[] GetExtenderProviders()
            {
                return new global::System.ComponentModel.IExtenderProvider[0];
            }
        }

        private global::System.ComponentModel.IComponent component;

        private global::System.ComponentModel.IContainer container;

        private global::System.ComponentModel.Design.IMenuCommandService menuCommandService;

        private global::System.ComponentModel.Design.IExtenderListService extenderListService;

        private string name;

        public DesignSite(global::System.ComponentModel.IComponent component, global::System.ComponentModel.IContainer container)
        {
            this.component = component;
            this.container = container;
            menuCommandService = NewMenuCommandService(component);
            extenderListService = new DesignSite.EmptyExtenderListService();
        }

        /// <summary>
        /// Called from the constructor, so an override runs before a derived class's constructor
        /// body and can't rely on fields that body sets.
        /// </summary>
        protected virtual global::System.ComponentModel.Design.IMenuCommandService NewMenuCommandService(global::System.ComponentModel.IComponent component)
        {
            return new global::MenuCommandService(component);
        }

        public global::System.ComponentModel.IComponent Component
        {
            get { return component; }
        }

        public global::System.ComponentModel.IContainer Container
        {
            get { return container; }
        }

        public bool DesignMode
        {
            get { return false; }
        }

        public string Name
        {
            get { return name; }
            set { name = value; }
        }

        /// <summary>
        /// A null serviceType falls through to null. So does any type other than the two matched
        /// here by exact Type equality; a derived interface is not matched.
        /// </summary>
        public object GetService(global::System.Type serviceType)
        {
            if (serviceType != null)
            {
                if (serviceType.Equals(typeof(global::System.ComponentModel.Design.IMenuCommandService)))
                {
                    return menuCommandService;
                }
                if (serviceType.Equals(typeof(global::System.ComponentModel.Design.IExtenderListService)))
                {
                    return extenderListService;
                }
            }
            return null;
        }
    }
}
