// Live trace of the running programs. A program's trace (slTools CTrace/CBaseTrace writes every
// line to System.Diagnostics.Trace) reaches the trace tool through DebugTraceListener, named in the
// program's .exe.config; the trace tool's viewer receives it through DebugListener.
// Each write goes as one UDP datagram to the loopback address: the sender's process id (4 bytes,
// little-endian), then the text in UTF-8.
//
//   <system.diagnostics>
//     <trace autoflush="true" indentsize="4">
//       <listeners>
//         <add name="live" type="Syvoza.slMiscCS.DebugTraceListener, Syvoza.slMiscCS" initializeData="4545" />
//       </listeners>
//     </trace>
//   </system.diagnostics>
using System;
using System.Diagnostics;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace Syvoza.slMiscCS
{
    /// <summary>A piece of trace text and the id of the process that wrote it.</summary>
    public class DebugMessageAvailableEventArgs : EventArgs
    {
        public DebugMessageAvailableEventArgs(string message, int procId)
        {
            Message = message;
            ProcId = procId;
        }

        public string Message { get; }
        public int ProcId { get; }
    }

    public delegate void DebugMessageAvailableEventHandler(object sender, DebugMessageAvailableEventArgs e);

    /// <summary>
    /// Receives the trace the programs send through DebugTraceListener and raises
    /// DebugMessageAvailable for each piece, on a thread of its own.
    /// </summary>
    public class DebugListener
    {
        /// <summary>Port of the loopback address the listener receives on, and DebugTraceListener's default.</summary>
        public const int DefaultPort = 4545;

        UdpClient _socket;
        Thread _thread;

        public event DebugMessageAvailableEventHandler DebugMessageAvailable;

        public bool IsRunning => _socket != null;

        public void Start()
        {
            if (_socket != null) return;
            var socket = new UdpClient(new IPEndPoint(IPAddress.Loopback, DefaultPort));
            _socket = socket;
            _thread = new Thread(() => Receive(socket)) { IsBackground = true, Name = "DebugListener" };
            _thread.Start();
        }

        public void Stop()
        {
            var socket = _socket;
            if (socket == null) return;
            _socket = null;
            socket.Close();
            if (_thread != null && _thread != Thread.CurrentThread) _thread.Join(1000);
            _thread = null;
        }

        void Receive(UdpClient socket)
        {
            var from = new IPEndPoint(IPAddress.Any, 0);
            while (true)
            {
                byte[] data;
                try { data = socket.Receive(ref from); }
                catch (ObjectDisposedException) { return; }
                catch (SocketException)
                {
                    // Closing the socket ends a pending Receive this way; anything else is skipped.
                    if (!ReferenceEquals(_socket, socket)) return;
                    continue;
                }
                if (data.Length < 4) continue;
                int procId = BitConverter.ToInt32(data, 0);
                string message = Encoding.UTF8.GetString(data, 4, data.Length - 4);
                DebugMessageAvailable?.Invoke(this, new DebugMessageAvailableEventArgs(message, procId));
            }
        }
    }

    /// <summary>
    /// Trace listener that sends each write to the DebugListener of the trace tool on this machine.
    /// initializeData in the .exe.config gives the port (DebugListener.DefaultPort when empty).
    /// Nothing is sent back and nothing waits: with no tool listening the text is lost.
    /// </summary>
    public class DebugTraceListener : TraceListener
    {
        readonly IPEndPoint _target;
        readonly byte[] _pid = BitConverter.GetBytes(Process.GetCurrentProcess().Id);
        readonly UdpClient _socket = new UdpClient(AddressFamily.InterNetwork);

        public DebugTraceListener() : this(null) { }

        public DebugTraceListener(string initializeData)
        {
            int port = DebugListener.DefaultPort;
            if (!string.IsNullOrWhiteSpace(initializeData)) port = int.Parse(initializeData.Trim());
            _target = new IPEndPoint(IPAddress.Loopback, port);
        }

        public override void Write(string message)
        {
            Send(Indent() + message);
        }

        public override void WriteLine(string message)
        {
            Send(Indent() + message + Environment.NewLine);
            NeedIndent = true;
        }

        /// <summary>The indent of a new line, sent with its text so that each write stays one piece.</summary>
        string Indent()
        {
            if (!NeedIndent) return "";
            NeedIndent = false;
            return new string(' ', IndentLevel * IndentSize);
        }

        void Send(string message)
        {
            byte[] text = Encoding.UTF8.GetBytes(message ?? "");
            var data = new byte[4 + text.Length];
            Buffer.BlockCopy(_pid, 0, data, 0, 4);
            Buffer.BlockCopy(text, 0, data, 4, text.Length);
            try { _socket.Send(data, data.Length, _target); }
            catch (SocketException) { }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) _socket.Close();
            base.Dispose(disposing);
        }
    }
}
