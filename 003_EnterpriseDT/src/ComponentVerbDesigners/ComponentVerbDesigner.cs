/*
 * Designer that passes its component to ComponentDesignerBase and, when asked for verbs, builds a
 * SecureFtpComponentDesigner around that same component.
 */
using System.Drawing.Design;
using System.ComponentModel.Design;
using System.ComponentModel;
using System.Windows.Forms.Design;
using EnterpriseDT.Net.Ftp.Forms;
namespace ComponentVerbDesigners
{
	internal class ComponentVerbDesigner : ComponentDesignerBase
	{
		internal ComponentVerbDesigner(System.ComponentModel.IComponent  component) : base(component)
		{
		}
		protected override DesignerVerbCollection NewVerbs(System.ComponentModel.IComponent  component)
		{
			return new FtpComponentDesign.SecureFtpComponentDesigner(component);
		}
	}
}
