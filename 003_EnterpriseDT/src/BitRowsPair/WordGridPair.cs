/*
 * Holds two ulong grids, each made by its own factory call with identical arguments.
 */
using System.Runtime.CompilerServices;

namespace BitRowsPair
{
    internal sealed class WordGridPair
    {
        internal WordGridPair(uint a)
        {
            this.FirstRows = Support.MatrixFactory.Create(2u, a);
            this.SecondRows = Support.MatrixFactory.Create(2u, a);
        }

        /// <summary>
        /// Field is writable, so callers can replace either grid after construction.
        /// </summary>
        internal ulong[][] FirstRows;

        internal ulong[][] SecondRows;
    }
}
