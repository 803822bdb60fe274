/*
 * Two-state setting, where zero is None and one is Enabled.
 */
namespace ConnectionModes
{
	internal enum ProtocolChoice
	{
		None = 0,
		Enabled = 1
	}
}
