/*
 * Gives names to two power-of-two option values and a zero default.
 */
namespace CompatibilityOptions
{
	internal enum CompatibilityFlags2 
  {
		None = 0,
    IgnoreHostAddress = 32,
    Option4096 = 4096,
	}
}
