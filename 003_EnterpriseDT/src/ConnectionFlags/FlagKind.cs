/*
 * Two flag kinds stored as a byte and numbered from one, so a zeroed value matches neither name.
 */
namespace ConnectionFlags
{
    internal enum FlagKind : byte
    {
        Primary = 1,
        Secondary = 2
    }
}
