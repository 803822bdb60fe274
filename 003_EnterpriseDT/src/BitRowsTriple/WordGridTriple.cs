/*
 * Holds three ulong grids, each made by its own factory call with 2 and the constructor's
 * argument, like the paired form.
 */
using System.Runtime.CompilerServices;

namespace BitRowsTriple
{
    internal sealed class WordGridTriple
    {
        internal WordGridTriple(uint a)
        {
            this.FirstRows = Support.MatrixFactory.Create(2u, a);
            this.SecondRows = Support.MatrixFactory.Create(2u, a);
            this.ThirdRows = Support.MatrixFactory.Create(2u, a);
        }

        internal ulong[][] FirstRows;

        internal ulong[][] SecondRows;

        /// <summary>
        /// The third grid is built last, after the other two.
        /// </summary>
        internal ulong[][] ThirdRows;
    }
}
