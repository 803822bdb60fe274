/*
 * Collects byte chunks into one array of fixed size. Each Write copies to the index startOffset +
 * position and then moves position forward. Remaining is the capacity minus both of those values.
 * Callers read the array through Buffer and may set Position or StartOffset directly. Reset sets
 * both back to zero.
 */
using System;

namespace Buffers {
    /// <summary>固定容量のバイトバッファ</summary>

    internal class ByteBufferWriter {
        /// <summary>バイト配列</summary>

        private byte[] buffer;

        /// <summary>開始オフセット</summary>
        private int startOffset;

        /// <summary>有効データ数</summary> 
        private int position;

        /// <summary>バッファを作成する</summary>
        /// <param name="capacity">容量(Byte)</param>
        internal ByteBufferWriter( int capacity ) {
            buffer = new byte[ capacity ];
            Reset();
        }

        /// <summary>初期状態に戻す</summary>
        internal void Reset() {
            startOffset = 0;
            position = 0;
        }

        /// <summary>Buffer -> 取り込み</summary>
        internal void Write( byte[] source, int offset, int count ) {
            // For example, with capacity 10, startOffset 2 and position 5, Remaining is 3, so a
            // count of 4 throws and a count of 3 fits.
            if( count > Remaining ) {
                throw new ApplicationException("Copy buffer overwrite");
            }

            System.Buffer.BlockCopy( source /* コピー元の配列 */, offset /* byte 単位で、コピー元配列へのオフセット。 */, buffer /* コピー先の配列 */, startOffset + position /* コピー先の配列の中で書き込みが開始されるオフセット */, count /* コピーする byte 数 */ );
            // Position counts bytes written after startOffset, so it is not an absolute index into
            // the array.
            position += count;
        }

        /// <summary>バッファ</summary>
        internal byte[] Buffer {
            get {
                return buffer;
            }
        }

        /// <summary>取り込み寸法</summary>

        internal int Position {
            get {
                return position;
            }
            set {
                position = value;
            }
        }

        /// <summary>開始オフセット</summary>

        internal int StartOffset {
            get {
                return startOffset;
            }
            set {
                startOffset = value;
            }
        }

        /// <summary>残りの容量 [Byte]</summary>
        internal int Remaining {
            get {
                return buffer.Length - startOffset - position;
            }
        }
    }
}
