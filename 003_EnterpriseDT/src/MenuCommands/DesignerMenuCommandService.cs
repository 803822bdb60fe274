/*
 * Implements IMenuCommandService only as far as verb lookup: FindCommand, GlobalInvoke and Verbs
 * all read the collection of a VerbProvider built in the constructor. The add, remove and
 * context-menu members do nothing.
 */
namespace MenuCommands {
    using System.ComponentModel.Design;

    //
    // DesignerMenuCommandService:
    // simple shell to enable us to attach editor parameter-specific designer menu items
    //
    internal class DesignerMenuCommandService : IMenuCommandService {

	static DesignerMenuCommandService() {}

	protected virtual VerbProviders.VerbProvider NewVerbs(System.ComponentModel.IComponent component) {
	    return new VerbProviders.VerbProvider(component);
	}

	private VerbProviders.VerbProvider verbProvider;

	internal DesignerMenuCommandService(System.ComponentModel.IComponent component) {
	    // NewVerbs is virtual and is called from the constructor, so an override runs before the
	    // subclass's own constructor body.
	    this.verbProvider = NewVerbs(component);
	}

	public void AddCommand(MenuCommand oMCmd) {
	}

	public void RemoveVerb(DesignerVerb oDVerb) {
	}

	public void RemoveCommand(MenuCommand oMCmd) {
	}

	public MenuCommand FindCommand(CommandID cidTest) {
	    DesignerVerb verb = null;

	    foreach (DesignerVerb menuVerb in verbProvider.GetVerbs()) {
		// object.Equals compares CommandIDs by value, so both GUID and ID must match; the first
		// match wins.
		if (object.Equals(menuVerb.CommandID, cidTest)) {
		    verb = menuVerb;
		    break;
		}
	    }

	    return verb;
	}

	public bool GlobalInvoke(CommandID cidTest) {
	    DesignerVerb verb = null;

	    foreach (DesignerVerb menuVerb in verbProvider.GetVerbs()) {
		if (object.Equals(menuVerb.CommandID, cidTest)) {
		    verb = menuVerb;
		    break;
		}
	    }

	    if (verb != null) {
		verb.Invoke();
		return true;
	    }

	    // Returns false when no verb has that ID, and nothing is invoked.
	    return false;
	}

	public void ShowContextMenu(CommandID cidContextMenu, int x, int y) {
	}

	public DesignerVerbCollection Verbs {
	    get {
		return verbProvider.GetVerbs();
	    }
	}

	public void AddVerb(DesignerVerb oDVerb) {
	}
    }
}
