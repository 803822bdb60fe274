/*
 * Two connection modes, with Passive as zero and therefore the default value.
 */
namespace ConnectionModes
{
    internal enum ConnectionMode
    {
        Passive = 0,
        Active = 1,
    }
}
