/*
 * Designer host for the FTP component whose menu command service is a ComponentVerbDesigner built
 * around the same component that was passed to the base constructor.
 */
using System.Drawing.Design;
using System.ComponentModel;
namespace FtpComponentDesigners
{
	internal class FtpComponentDesigner : ComponentDesignerHost
	{
		public FtpComponentDesigner(System.ComponentModel.IComponent  component, System.ComponentModel.IContainer  container) : base(component, container)
		{
		}
		protected override System.ComponentModel.Design.IMenuCommandService CreateMenuCommandService(System.ComponentModel.IComponent  component)
		{
			return new ComponentVerbDesigners.ComponentVerbDesigner(component);
		}
	}
}
