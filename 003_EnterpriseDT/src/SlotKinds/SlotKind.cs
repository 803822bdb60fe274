/*
 * Five ordered slot positions, valued zero through four.
 */
namespace SlotKinds
{
    internal enum SlotKind
    {
        First = 0,
        Second = 1,
        Third = 2,
        Fourth = 3,
        Fifth = 4,
    }
}
