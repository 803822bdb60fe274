/*
 * A menu command service backed by a fixed command table built for one component. Lookup and
 * global invoke work only for command IDs under the table's two GUIDs. Adding or removing commands
 * or verbs, and showing context menus, do nothing.
 */
using System.ComponentModel;
using System.ComponentModel.Design;

namespace DesignerMenuServices
{
	internal class DesignerMenuCommandService : IMenuCommandService
	{
		private DesignerMenuCommands.MenuCommandTable commandTable;


		internal DesignerMenuCommandService(IComponent component)
		{
			commandTable = new DesignerMenuCommands.MenuCommandTable(component);
		}

		public void AddCommand(MenuCommand command)
		{
		}

		public void RemoveVerb(DesignerVerb verb)
		{
		}

		public void RemoveCommand(MenuCommand command)
		{
		}

		public MenuCommand FindCommand(CommandID commandID)
		{
			// The command ID's number indexes the same collection that Verbs returns; commands
			// under any other GUID give null.
			if (commandID.Guid == DesignerMenuCommands.MenuCommandTable.L50Gcbsnw || commandID.Guid == DesignerMenuCommands.MenuCommandTable.A7Upm7HyV)
				return commandTable.ls()[commandID.ID];
			return null;
		}

		public bool GlobalInvoke(CommandID commandID)
		{
			if (commandID.Guid == DesignerMenuCommands.MenuCommandTable.L50Gcbsnw || commandID.Guid == DesignerMenuCommands.MenuCommandTable.A7Upm7HyV)
			{
				commandTable.ls()[commandID.ID].Invoke();
				return true;
			}
			return false;
		}

		public void ShowContextMenu(CommandID menuID, int x, int y)
		{
		}

		public void AddVerb(DesignerVerb verb)
		{
		}

		public DesignerVerbCollection Verbs
		{
			get
			{
				return commandTable.ls();
			}
		}

	}
}
