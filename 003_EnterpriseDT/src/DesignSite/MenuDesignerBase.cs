/*
 * An ISite that places one component in a container and answers requests for just two services.
 * One is a menu command service built once in the constructor. The other is an extender list
 * service that reports no providers. DesignMode is always false, and Name is a plain settable
 * field.
 */
using System;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace DesignSite
{
	internal class MenuDesignerBase : ISite
	{

		private IComponent component ;
		private IContainer container;
		private IMenuCommandService menuCommandService;
		private IExtenderListService extenderListService;
		private string name ;


		public MenuDesignerBase(IComponent component, IContainer container)
		{
			this.component = component;
			this.container = container;
			// This virtual call runs inside the constructor, so an override executes before any
			// subclass constructor body. By default it builds a ComponentMenuCommandService for
			// the component.
			menuCommandService = NewMenuCommandService(component);
			extenderListService = new EmptyExtenderList();
		}

		protected virtual IMenuCommandService NewMenuCommandService(IComponent component)
		{
			return new MenuCommandServices.ComponentMenuCommandService( component ) ;
		}


		public IComponent Component
		{
			get { return component ; }
		}

		public IContainer Container
		{
			get { return container; }
		}

		public bool DesignMode
		{
			get { return false ; }
		}

		public string Name
		{
			get { return name; }
			set { name = value; }
		}

		public object GetService(Type serviceType)
		{
			if( serviceType != (Type) null)
			{
				if( serviceType.Equals(typeof(IMenuCommandService)))
					return menuCommandService ;
				if( serviceType.Equals(typeof(IExtenderListService))) 
					return extenderListService ;
			}
			// A null type or any other service type yields null.
			return null;
		}

		private class EmptyExtenderList : IExtenderListService 
		{
			public IExtenderProvider[] GetExtenderProviders()
			{
				return new IExtenderProvider[0];
			}
		}
	}
}
