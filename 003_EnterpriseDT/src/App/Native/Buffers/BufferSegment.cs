/*
 * Mutable value struct grouping two native pointers with an integer offset and length; it holds
 * data only.
 */
using System;

namespace App.Native.Buffers
{
    internal struct BufferSegment
    {
        public IntPtr Buffer;

        public int Offset;

        public int Length;

        public IntPtr Pointer;
    }
}
