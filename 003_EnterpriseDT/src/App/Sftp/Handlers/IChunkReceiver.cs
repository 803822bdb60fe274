/*
 * Channel handler contract extended by one method that accepts a byte range from an array.
 */
namespace App.Sftp.Handlers
{
    internal interface IChunkReceiver : dlrOCHogaBELYiJDqd.IChannelHandler
    {
        void ReceiveChunk(byte[] buffer, int offset, int count);
    }
}
