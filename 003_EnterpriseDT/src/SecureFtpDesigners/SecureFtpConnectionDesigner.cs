/*
 * Designer for the secure connection component. After base initialization it replaces the contents
 * of UhftYwIxLa with a single SecureFTPConnectionActionList for the component, and it builds its
 * verbs as a SecureFtpComponentDesigner around the same component.
 */
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.ComponentModel;
using System.Windows.Forms.Design;
using EnterpriseDT.Net.Ftp.Forms;
namespace SecureFtpDesigners
{
	internal class SecureFtpConnectionDesigner : ConnectionDesignerBase
	{
		public override void Initialize(System.ComponentModel.IComponent component)
		{
			base.Initialize(component);
			UhftYwIxLa.Clear();
			UhftYwIxLa.Add((System.ComponentModel.Design.DesignerActionList)new EnterpriseDT.Net.Ftp.Design.SecureFTPConnectionActionList(component, this));
		}
		internal override DesignerVerbCollection NewVerbs(System.ComponentModel.IComponent component)
		{
			return new FtpComponentDesign.SecureFtpComponentDesigner(component);
		}
	}
}
