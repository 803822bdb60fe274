/*
 * Designer host that differs from its base only by supplying a ComponentMenuCommandService for the
 * component; the constructor passes both arguments straight to the base.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using Microsoft.Win32;
using System.ComponentModel.Design.Serialization; 


namespace FtpMenuDesigner
{
	/// <summary>
	/// Document designer that supplies its own menu command service.
	/// </summary>
	internal class ExFtpMenuDesigner : DesignerHosts.ComponentDesignerHost
	{
		public ExFtpMenuDesigner(IComponent aComponent, IContainer aContainer) : base(aComponent, aContainer)
		{
		}
		override protected IMenuCommandService CreateMenuCommandService(IComponent component)
		{
			return new MenuCommandServices.ComponentMenuCommandService(component);
		}
	}
}
