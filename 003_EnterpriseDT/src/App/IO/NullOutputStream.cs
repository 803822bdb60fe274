/*
 * An output stream that discards every byte written to it, whether written singly or from a
 * buffer.
 */
namespace App.IO
{
    internal class NullOutputStream
        : EnterpriseDT.BouncyCastle.Utilities.IO.BaseOutputStream
    {
        public override void WriteByte(
            byte b)
        {
        }

        public override void Write(
            byte[] buffer,
            int offset,
            int count)
        {
        }
    }
}
