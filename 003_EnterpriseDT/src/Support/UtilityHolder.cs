/*
 * Declares an empty internal class with no members or behaviour.
 */
namespace Support
{
    internal class UtilityHolder
    {
    }
}
