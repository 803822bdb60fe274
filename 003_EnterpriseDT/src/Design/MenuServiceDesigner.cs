using EaD9UUlA5mJLUlbKfb;
using System.Windows.Forms;
using System.ComponentModel.Design;
using WSovRrbbHGdeOBCNX3a;

namespace Design
{
	/// <summary>
	/// The purpose of this thing is to override the usual VS.NET menu command service with
	/// a specialized version.
	/// </summary>
	internal class MenuServiceDesigner : MenuDesignerBase
	{
		public MenuServiceDesigner( System.ComponentModel.IComponent component, System.ComponentModel.IContainer container )
			: base( component, container )
		{
		}

		protected override System.ComponentModel.Design.IMenuCommandService NewMenuCommandService( System.ComponentModel.IComponent component )
		{
			// Each designed component gets its own MenuCommandService from this factory, replacing
			// the service the base would otherwise supply.
			return new MenuCommandService( component );
		}
	}
}
