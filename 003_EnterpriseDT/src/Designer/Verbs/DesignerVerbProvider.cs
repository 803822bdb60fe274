using aa;
using System.ComponentModel;
namespace Designer.Verbs
{
	/// <summary>
	/// Supplies designer verbs by wrapping the component in a ComponentVerb.
	/// </summary>
	internal class DesignerVerbProvider : IUlvagbFxw4QoAyYtE
	{
		internal override bgTl6c73uDgsxjAXrR.DesignerVerbCollection NewVerbs(IComponent item)
		{
			return new LcefaDxPYIeFjQs6viO.ComponentVerb(item);
		}
	}
}
