/*
 * Mutable value struct pairing an integer start and count with a native handle; data only.
 */
using System;

namespace App.Native.Layouts
{
    internal struct ChunkHeader
    {
        public int Start;

        public int Count;

        public IntPtr Handle;
    }
}
