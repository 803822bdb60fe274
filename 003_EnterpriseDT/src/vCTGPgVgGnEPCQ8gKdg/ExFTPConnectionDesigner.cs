using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;

using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Design;


namespace vCTGPgVgGnEPCQ8gKdg
{
	/// <summary>
	/// Designer for the ExFTPConnection.
	/// </summary>
	internal class ExFTPConnectionDesigner : ComponentDesigner

	{
		private GF840qEnFwNGBYAYtiE.NDQlJpE2Ry4uDOnjMJF designerVerbs;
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
		internal virtual GF840qEnFwNGBYAYtiE.NDQlJpE2Ry4uDOnjMJF NewVerbs(IComponent component)
		{
			return new GF840qEnFwNGBYAYtiE.NDQlJpE2Ry4uDOnjMJF(component);
		}

		/// <summary>
		/// reaction to double clicking component
		/// @see System.ComponentModel.Design.IDesigner#DoDefaultAction()
		/// @see System.ComponentModel.Design.ComponentDesigner#DoDefaultAction()
		/// </summary>
		public override void DoDefaultAction()
		{
			this.designerVerbs.hejEDFk5Te();
		}

		/// <summary>
		/// allows the adding of verbs to the context menu.
		/// @see System.ComponentModel.Design.IDesigner#Verbs
		/// @see System.ComponentModel.Design.ComponentDesigner#Verbs
		/// </summary>

		public override DesignerVerbCollection Verbs
		{
			get { return designerVerbs.xGSEjV25fy(); }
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
