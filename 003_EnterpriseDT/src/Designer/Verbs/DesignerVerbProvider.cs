/*
 * Gives the designer a component verb set for each component it is asked about.
 */
using aa;
using System.ComponentModel;
namespace Designer.Verbs
{
	internal class DesignerVerbProvider : DesignerVerbProviderBase
	{
		internal override VerbCollections.DesignerVerbCollection NewVerbs(IComponent item)
		{
			return new ComponentVerbs.ComponentVerb(item);
		}
	}
}
