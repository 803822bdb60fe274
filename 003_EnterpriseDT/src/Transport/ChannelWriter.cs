/*
 * Abstract base for byte writers bound to a Connection: subclasses supply write, flush, close and
 * DataAvailable, and SetConnection can swap the connection later.
 */
namespace Transport {
internal abstract class ChannelWriter {
protected Connection Connection;
internal abstract void Write(byte[] p0, int p1, int p2);
internal abstract void WriteByte(byte p0);
internal abstract void Flush();
internal abstract void Close();
internal abstract bool DataAvailable { get; }
protected ChannelWriter(Connection connection) { Connection = connection; }
public void SetConnection(Connection connection) { Connection = connection; }
}
}
