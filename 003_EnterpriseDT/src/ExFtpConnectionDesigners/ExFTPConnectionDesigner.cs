using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;

using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Design;


namespace ExFtpConnectionDesigners
{
	/// <summary>
	/// Designer for the ExFTPConnection.
	/// </summary>
	internal class ExFTPConnectionDesigner : ComponentDesigner

	{
		private ExFtpDesignerVerbs.ExFTPConnectionVerbs designerVerbs;
		protected DesignerActionListCollection ActionListCollection;

		/// <summary>
		/// @see System.ComponentModel.Design.IDesigner#Initialize(System.ComponentModel.IComponent)
		/// @see System.ComponentModel.Design.ComponentDesigner#Initialize(System.ComponentModel.IComponent)
		/// </summary>
		/// <param name="component"></param>
		public override void Initialize(IComponent component)
		{
			// The base must be initialized before the verbs and action lists use the component.
			base.Initialize(component);

			this.designerVerbs = NewVerbs(component);

			ActionListCollection = new DesignerActionListCollection();
			ActionListCollection.Add(new ExFTPConnectionActionList(component, this));
		}

		/// <summary>
		/// Virtual so a derived designer can supply different verbs.
		/// </summary>
		internal virtual ExFtpDesignerVerbs.ExFTPConnectionVerbs NewVerbs(IComponent component)
		{
			return new ExFtpDesignerVerbs.ExFTPConnectionVerbs(component);
		}

		/// <summary>
		/// reaction to double clicking component
		/// @see System.ComponentModel.Design.IDesigner#DoDefaultAction()
		/// @see System.ComponentModel.Design.ComponentDesigner#DoDefaultAction()
		/// </summary>
		public override void DoDefaultAction()
		{
			this.designerVerbs.DoDefaultAction();
		}

		/// <summary>
		/// allows the adding of verbs to the context menu.
		/// @see System.ComponentModel.Design.IDesigner#Verbs
		/// @see System.ComponentModel.Design.ComponentDesigner#Verbs
		/// </summary>

		public override DesignerVerbCollection Verbs
		{
			get { return designerVerbs.GetVerbs(); }
		}

		/// <summary>
		/// provides action lists for users supporting rich designer
		/// functionality
		/// @see System.ComponentModel.Design.ComponentDesigner#ActionLists
		/// </summary>

		public override DesignerActionListCollection ActionLists
		{
			get { return ActionListCollection; }
		}
	}
}
