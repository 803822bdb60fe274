/*
 * A write-only, forward-only Stream that sends bytes to an open remote file handle through the
 * file's subsystem, keeping its own offset. Write splits the data into chunks no larger than the
 * smaller of the remote window and the max packet size, less 30 bytes, and blocks for window space
 * when too little is left. In parallel mode each chunk goes out with BeginWriteFile and its
 * request id is tracked. In serial mode WriteFile sends each chunk. Close checks outstanding ids
 * and then, in a finally block, calls thmm6qvFg3j on the file.
 */
namespace SftpFileWriting;
using System;
using EnterpriseDT.Util.Debug;

using System.Collections;
using System.IO;
using EnterpriseDT.Net.Ftp.Ssh;
using SftpRemoteFiles;


internal class SftpFileStreamWriter : Stream
{
       private static Logger log;

       /// <summary>
       /// The remote offset of the next write. It starts at 0, or at the file's size when
       /// appending, and is also what Length reports.
       /// </summary>
       private long position;

       private SftpFile file;

       /// <summary>
       /// Boxed int ids of parallel writes not yet confirmed; serial writes never add to it.
       /// </summary>
       private ArrayList pendingRequests;

       /// <summary>
       /// Data is written in parallel?
       /// </summary>
       private bool parallelMode;

       public override bool CanRead
       {
               get
               {
                       return false;
               }
       }

       public override bool CanSeek
       {
               get
               {
                       return false;
               }
       }

       public override bool CanWrite
       {
               get
               {
                       return true;
               }
       }

       public override long Length
       {
               get
               {
                       return position;
               }
       }

       public override long Position
       {
               get
               {
                       return position;
               }
               set
               {
                       throw new System.NotSupportedException("Cannot set Position");
               }
       }

       static SftpFileStreamWriter()
       {
               log = Logger.GetLogger("SFTPFileStreamWriter");
       }

       public SftpFileStreamWriter(bool parallel, SftpFile sftpFile, bool append)
       {
               pendingRequests = new ArrayList();
               parallelMode = true;
               
               parallelMode = parallel;
               log.Debug("Parallel mode = " + parallel);
               // Both the handle and the subsystem must be present, or construction fails with
               // IOException before the file is stored.
               if (sftpFile.GetHandle() == null)
               {
                       throw new global::System.IO.IOException("The file does not have a valid handle!");
               }
               if (sftpFile.GetSubsystem() == null)
               {
                       throw new global::System.IO.IOException("The file is not attached to an SFTP subsystem!");
               }
               file = sftpFile;
               // Append starts writing after the file's current size from its attributes;
               // otherwise writes begin at offset 0 and overwrite from the start.
               if (append)
               {
                       position = sftpFile.GetAttributes().Size;
               }
       }

       /// <summary>
       /// Nothing is buffered here: Write sends each chunk immediately, and parallel requests are
       /// only confirmed by Close.
       /// </summary>
       public override void Flush()
       {
       }

       public override void SetLength(long value)
       {
               throw new System.NotSupportedException("SetLength not supported");
       }

       public override int Read(byte[] buffer, int offset, int count)
       {
               return 0;
       }

       public override long Seek(long offset, SeekOrigin origin)
       {
               throw new System.NotSupportedException("Seek not supported");
       }

       public override void Write(byte[] buffer, int offset, int count)
       {
               int written = 0;
               // The max packet size is read once per call, but the window is re-read on every
               // loop pass because each chunk sent uses some of it.
               uint maxPacketSize = (uint)file.GetSubsystem().MaxPacketSize();
               while (written < count)
               {
                       int available = (int)((file.GetSubsystem().RemoteWindowSize() < maxPacketSize) ? file.GetSubsystem().RemoteWindowSize() : maxPacketSize);
                       
                       // 30 bytes are held back from each chunk. With a window of 1000 and a max
                       // packet of 32768, a chunk can hold at most 970 bytes.
                       available -= 30;
                       // With 30 or fewer bytes available, this blocks until at least 30 bytes of
                       // window exist, then recomputes the chunk size without sending.
                       if (available <= 0)
                       {
                               file.GetSubsystem().WaitForWindowSpace(30);
                               continue;
                       }
                       // Take the smaller of the space available and the bytes still to send. For
                       // count 2500 with 970 available each time, the chunks are 970, 970 and 560.
                       int chunk = (available < count - written) ? available : (count - written);
                       if (parallelMode)
                       {
                               // BeginWriteFile returns an id without waiting for the reply.
                               // Pruning confirmed ids before adding the new one keeps the list
                               // from growing across long writes.
                               int requestId = file.GetSubsystem().BeginWriteFile(file.GetHandle(), position, buffer, offset + written, chunk);
                               RemoveCompletedRequests();
                               pendingRequests.Add(requestId);
                       }
                       else
                       {
                               file.GetSubsystem().WriteFile(file.GetHandle(), position, buffer, offset + written, chunk);
                       }
                       // The offset advances as soon as a chunk is sent, so the next parallel
                       // chunk targets the following bytes even before the server replies.
                       position += chunk;
                       written += chunk;
               }
       }



       /// <summary>
       /// Rebuilds the list, keeping only the ids for which IsRequestOk returns false, and replaces
       /// the field with it.
       /// </summary>
       private void RemoveCompletedRequests()
       {
               ArrayList remaining = new ArrayList();
               for (int i = 0; i < pendingRequests.Count; i++)
               {
                       int requestId = (int)pendingRequests[i];
                       if (!file.GetSubsystem().IsRequestOk(requestId))
                       {
                               remaining.Add(requestId);
                       }
               }
               pendingRequests = remaining;
       }

       /// <summary>
       /// Checks each id in order. The first SFTPException becomes an IOException carrying its
       /// message, which stops the loop, so later ids go unchecked.
       /// </summary>
       private void WaitForPendingRequests()
       {
               for (int i = 0; i < pendingRequests.Count; i++)
               {
                       int requestId = (int)pendingRequests[i];
                       try
                       {
                               file.GetSubsystem().VerifyRequestOK(requestId);
                       }
                       catch (SFTPException exp)
                       {
                               throw new global::System.IO.IOException(exp.Message);
                       }
               }
       }

       /// <summary>
       /// A single byte is always written synchronously at the current offset, skipping the window
       /// checks and the pending list even in parallel mode.
       /// </summary>
       public override void WriteByte(byte value)
       {
               byte[] singleByte = new byte[1];
               singleByte[0] = value;
               file.GetSubsystem().WriteFile(file.GetHandle(), position, singleByte, 0, 1);
               position++;
       }

       public override void Close()
       {
               try
               {
                       // In parallel mode completed ids are pruned and the rest awaited here; in
                       // serial mode the list is empty, since serial writes add no ids.
                       if (parallelMode)
                       {
                               RemoveCompletedRequests();
                               WaitForPendingRequests();
                       }
                       else
                       {
                               WaitForPendingRequests();
                       }
               }
               finally
               {
                       // Being in finally, this call happens even when waiting for pending
                       // requests throws.
                       file.thmm6qvFg3j();
               }
       }
}
