using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO.Pipes;

namespace TORTALIX.General {
  /// <summary>
  /// This class is used to create a local server that will accept the command sent by "NamedPipeCmdClient" fire the "Command" event and then send the result back to there where required
  /// </summary>
  /// <seealso cref="NamedPipeCmdClient"/>
  /// <seealso cref="CmdServerCommandEventArgs"/>  
  public class NamedPipeCmdServer {

    /// <summary>
    /// This delegate is for the event that must be attached to before using NamedPipeCmdServer
    /// </summary>
    /// <param name="Sender">This is the "NamedPipeCmdServer" that fired the event</param>
    /// <param name="e">This object is used to supply the arguments to the event.  The user must supply reponses. Which are sent back optionall to the remote</param>
    public delegate void CommandEventHandler(object Sender, CmdServerCommandEventArgs e);

    private string _ServerName;
    private bool _IsOpen;
    private NamedPipeServerStream _Server;
    private object _LockToken = new object();
    // Set when a no-reply request asks to end the server while the pipe serves the next client.
    private volatile bool _EndPending;

    private bool _UniqueToSession = true;

    /// <summary>
    /// Constructors
    /// </summary>
    /// <param name="ServerName"></param>
    public NamedPipeCmdServer(string ServerName) { _ServerName = ServerName; }

    /// <summary>
    /// This proeprty is true if the object is opened and ready to try and connect to a remote
    /// </summary>
    public bool IsOpen { get { lock (_LockToken) { return _IsOpen; } } }

    /// <summary>
    /// Attempts to start the named pipe listener, ready to process connections from remotes.
    /// </summary>
    /// <returns>Return true if successful, false otherwise</returns>
    public bool TryStart() {
      if (IsOpen) { return true; }
      try {
        Start();
      } catch (Exception) { return false; }
      return true;
    } //TryStart

    /// <summary>
    /// The named pipe can be made unique to the current user session, default is true
    /// </summary>
    public bool UniqueToSession {
      get { return _UniqueToSession; }
      set {
        _UniqueToSession = value;
      }
    } //UniqueSession

    /// <summary>
    /// Starts the named pipe listener, ready to process connections from remotes.
    /// </summary>
    /// <example>
    /// The following example opens a named pipe server, using the name "MyServer".  The custom event handler "ServerCommande" is then used
    /// to process commands sent down by remotes to this server.\n
    /// <code>this.Server = new NamedPipeCmdServer("MyServer");
    /// this.Server.Command += new NamedPipeCmdServer.CommandEventHandler(ServerCommand);
    /// this.Server.Start();</code>
    /// </example>
    /// <exception cref="Exception">A generic exception is thrown if the objects state prevents a succesful start</exception>
    public void Start() {

      if (IsOpen) { return; }

      string uName = _ServerName;
      if (UniqueToSession) {
        uName += Process.GetCurrentProcess().SessionId;
      } //if
      _EndPending = false;

      // Only one instance of the pipe is allowed, so clients are served one at a time and others
      // wait in Connect until the server waits again.
      _Server = new NamedPipeServerStream(uName, PipeDirection.InOut, 1, PipeTransmissionMode.Byte, PipeOptions.Asynchronous);
      _Server.BeginWaitForConnection(WaitForConnectionAsyncCallback, null);
      // _IsOpen is set outside the lock, after the wait has begun.
      _IsOpen = true;

    } //Start

    /// <summary>
    /// This method is used to shutdown a named pipe server.  The pipe is closed, no other remotes may connect and the "Command" event is not raised
    /// </summary>
    public void End() {

      //check the servers state
      if (!IsOpen) { return; }

      lock (_LockToken) {
        _IsOpen = false;
        _Server.Close();
      } //lock

    } //End

    /// <summary>
    /// Helper method that contains the async "inner" methods called when a remote has connected via the named pipe
    /// </summary>
    /// <param name="result"></param>
    private void WaitForConnectionAsyncCallback(IAsyncResult result) {

      // End closes the pipe, which still completes the pending wait; this check stops that
      // callback from using a closed pipe.
      if (!IsOpen) { return; }

      bool loWaiting = false;
      try {
      _Server.EndWaitForConnection(result);

      // A client that disconnects mid message makes this throw inside the callback; the catch
      // below drops that client and waits again.
      List<KeyValuePair<string, string>> request = ArchiveFormatter.ReadVariableList(_Server);

      string loCommand = null;
      bool? loReturnRequired = null;

      //adjsut the buffer to make then nice and standard
      Dictionary<string, object> loParameters = new Dictionary<string, object>();
      foreach (KeyValuePair<string, string> kv in request) {

        string lName = kv.Key.ToLower();
        string rValue = kv.Value;

        // Only the first "command" and "returnrequired" are control values; repeats are kept as
        // ordinary parameters.
        if ((lName == "command") && (loCommand == null)) { loCommand = kv.Value; continue; }
        if ((lName == "returnrequired") && (loReturnRequired == null)) {
          loReturnRequired = StrTools.ToBool(kv.Value); continue;
        } //if

        object v;
        // Parameter values are a string, or a List<string> once a name repeats.
        if (loParameters.TryGetValue(lName, out v)) {
          //Add / manipulate the returned parameter

          List<string> lv;
          if (v is List<string>) {
            //if we get a parameter with a name that has already been supplied, then the new value
            //is added to the existing object, as a list if necessary, this is common to html form submissions
            //if that happens.  Note if the original input parameter name is a List, then this is transparetnly added to the list                           
            lv = (List<string>)v;
            lv.Add(rValue);
          } else {
            //the existing value is a single string, so replace it with a list holding both values, we always
            //pass strings, Windows does not like objects accross boundaries.
            lv = new List<string>();
            lv.Add(v.ToString());
            lv.Add(rValue);
            loParameters[lName] = lv;
          } //if-else
        } else {
          //this is the normal case, just add the new "name" and "value" to the dictionary
          loParameters.Add(lName, rValue);
        } //if-else
      } //next kv

      // A missing or empty "ReturnRequired" means the client is not waiting for a reply.
      if (loReturnRequired == null) { loReturnRequired = false; }
      // Without a reply the pipe is freed and listening resumes before the handler runs, so a slow
      // handler does not hold up the next client.
      if (!(bool)loReturnRequired) {

        //nothing is sent back, so close down the connection - ready for next message

        _Server.Disconnect();
        // The next connection may now arrive while this handler is still running.
        _Server.BeginWaitForConnection(WaitForConnectionAsyncCallback, null);
        loWaiting = true;

      } //if

      CmdServerCommandEventArgs e = new CmdServerCommandEventArgs(loCommand, loParameters, (bool)loReturnRequired);

      //if the command is missing, always null, we can send a response
      if (loCommand == null) {
        // A request with no command never raises the event; the client still gets Success false
        // with this message if it asked for a reply.
        e.ReturnMessage = "No command specified";
      } else {
        OnCommand(e);
      } //if-else

      //now see if we sending anything down the stream
      if (!(bool)loReturnRequired) {
        // In this path the pipe may already be serving the next client: that exchange is left to
        // finish and ends the server after it.
        if (e.EndServer || _EndPending) {
          _EndPending = true;
          if (!_Server.IsConnected) { End(); }
        } //if
        return;
      } //if

      // Reply order is Success, ReturnMessage, then the list and terminator, which the client
      // reads as one list.
      ArchiveFormatter.WriteVariable(_Server, "Success", e.Success.ToString());
      // A null message is written as "ReturnMessage=", so the client sees an empty string rather
      // than null.
      ArchiveFormatter.WriteVariable(_Server, "ReturnMessage", e.ReturnMessage);
      // A null ReturnParameters writes only the terminator.
      ArchiveFormatter.WriteVariableList(_Server, e.ReturnParameters);

      // The reply must be fully written before disconnecting, or the client's read fails.
      _Server.WaitForPipeDrain();
      _Server.Disconnect();

      if (e.EndServer || _EndPending) {
        End();
      } else {
        // Listening resumes only after the reply, so clients wanting replies are handled one at a
        // time.
        _Server.BeginWaitForConnection(WaitForConnectionAsyncCallback, null);
      } //if-else
      } catch (Exception) {
        // A failed exchange drops that client and listening resumes, unless the server is closed,
        // a wait is already pending or an end-server request was left to this exchange.
        if (!IsOpen || loWaiting) { return; }
        try {
          if (_Server.IsConnected) { _Server.Disconnect(); }
          if (_EndPending) { End(); return; }
          _Server.BeginWaitForConnection(WaitForConnectionAsyncCallback, null);
        } catch (Exception) { }
      } //try-catch

    } //WaitForConnectionAsyncCallback

    /// <summary>
    /// The user must hook to this event to process remotes' commands, the user is expected to supply results or effect an action
    /// </summary>
    public event CommandEventHandler Command;
    protected virtual void OnCommand(CmdServerCommandEventArgs e) {
      // With no handler attached, the reply carries Success false and a null message.
      if (Command != null) { Command(this, e); }
    } //OnCommand

  } //NamedPipeCmdServer

} //TORTALIX.General
