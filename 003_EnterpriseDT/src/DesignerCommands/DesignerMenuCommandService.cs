/*
 * Serves menu commands for a designed component from a verb set built once in the constructor.
 * Finding and globally invoking a command both scan that set's verbs for a matching command ID,
 * and the Verbs property exposes the same set. The add, remove and context-menu members leave it
 * unchanged.
 */
using System.ComponentModel;
using System.ComponentModel.Design;
using DesignerVerbSets;

namespace DesignerCommands
{
	internal class DesignerMenuCommandService : IMenuCommandService
	{
		private DesignerVerbSet verbs;

		internal DesignerMenuCommandService(IComponent component)
		{
			verbs = NewVerbs(component);
		}

		/// <summary>
		/// This is called from the base constructor, so an override runs before any derived
		/// constructor body.
		/// </summary>
		protected virtual DesignerVerbSet NewVerbs(IComponent component)
		{
			return new DesignerVerbSet(component);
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
            DesignerVerb v = null;
			// Returns the first verb whose CommandID equals the argument under object.Equals, so a
			// null ID matches a verb with a null ID; returns null when none match.
			foreach(DesignerVerb verb in verbs.GetVerbs()) {
				if (object.Equals(verb.CommandID, commandID)) {
                    v = verb;
                    break;
                }
            }
			return v;
		}

        public bool GlobalInvoke(CommandID commandID)
        {
            DesignerVerb v = null;
            foreach (DesignerVerb verb in verbs.GetVerbs())
            {
                if (object.Equals(verb.CommandID, commandID))
                {
                    v = verb;
                    break;
                }
            }
			if (v != null)
			{
				v.Invoke();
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
			get { return verbs.GetVerbs(); }
		}
	}
}
