using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO.Pipes;

namespace TORTALIX.General {
  /// <summary>
  /// This class can be used to send commands from a localmachine to another processes on that same machine.  Using a cmd semantic to get arbitrary functionality
  /// </summary>
  /// <example>
  /// The following codesnip will send the command WindowMove to a process on LocalMachine, with 4 additional parameter
  /// <code>
  /// NamedPipeCmdClient client = new NamedPipeCmdClient("MyServer");
  /// client.Command = "WindowMove";
  /// client.AddParameter("Process", "0");
  /// client.AddParameter("Handle", "0")
  /// client.AddParameter("ScreenLocationX", "30");
  /// client.AddParameter("ScreenLocationY", "40");
  /// client.SendCommand();
  /// </code>
  /// The following codesnip will send the command WindowGetHandle to a process on LocalBox by ClassName & Caption.  Also this example expects a return result
  /// <code>
  /// NamedPipeCmdClient client = new NamedPipeCmdClient("MyServer");
  /// client.Command = "WindowGetHandle";
  /// client.AddParameter("ClassName", "MyForm");
  /// client.AddParameter("Caption", "MyApp");
  /// client.ReturnRequired = true;
  /// 
  /// int handle;
  /// if (client.SendCommand()) {
  ///  Output.WriteLine("Succes");
  /// if (int.TryParse(client.ReturnParameters["handle"].ToString(), out handle)) ;
  ///     Output.WriteLine("Window has handle of " + handle);
  /// } else {
  ///   Output.WriteLine("Failed");
  ///   Output.WriteLine(client.ReturnMessage);
  /// } //if-else
  /// </code>
  /// </example>
  /// <seealso cref="NamedPipeCmdServer"/>
  /// <seealso cref="CmdServerCommandEventArgs"/>
  public class NamedPipeCmdClient {

    /// <summary>
    /// Milliseconds to wait for the server pipe; Connect throws on timeout and SendCommand then
    /// returns false.
    /// </summary>
    const int ConnectTimeOut = 2000;

    private string _ServerName;
    private string _Command;
    private List<KeyValuePair<string, string>> _Parameters = new List<KeyValuePair<string, string>>();
    private bool _ReturnRequired;
    /// <summary>
    /// Must match the server's setting, since it changes the pipe name on both ends.
    /// </summary>
    private bool _UniqueToSession = true;

    private bool _Success;
    private string _ReturnMessage;
    private Dictionary<string, object> _ReturnParameters = new Dictionary<string, object>();

    public NamedPipeCmdClient(string ServerName) {
      _ServerName = ServerName;
    } //Constructor

    /// <summary>
    /// This is the command to run, as set by the remote server if it supports this command
    /// </summary>
    public string Command {
      get { return _Command; }
      set { _Command = value; }
    } //Command

    /// <summary>
    /// This list of parameters that the remote server expects to support the specified "Command
    /// </summary>   
    public List<KeyValuePair<string, string>> Parameters {
      get { return _Parameters; }
    } //Parameters

    /// <summary>
    /// Helper to add another parameter to sen to the remote server
    /// </summary>
    /// <param name="Name">This is the parameter name</param>
    /// <param name="Value">This is the value to supply to "Name"</param>
    public void AddParameter(string Name, string Value) {
      Parameters.Add(new KeyValuePair<string, string>(Name, Value));
    } //AddParameter

    /// <summary>
    /// This is set to true if communication to the remote is required, this should only be set if the remote is expecting this, default is false
    /// </summary>
    public bool ReturnRequired {
      get { return _ReturnRequired; }
      set { _ReturnRequired = value; }
    } //ReturnRequired

    /// <summary>
    /// Helper to clear the objects state
    /// </summary>
    public void Clear() {
      Command = null;
      Parameters.Clear();
    } //Clear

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
    /// Attempts to connect to the specified remote server and send the command, also some return value may be obtained depending on ReturnRequird, Command and Parameters should be set
    /// </summary>
    /// <returns>Returns true if connection and command were successful, false otherwise</returns>
    public bool SendCommand() {

      // Results are reset first so nothing from a previous call survives a failed send.
      _Success = false;
      _ReturnMessage = null;
      _ReturnParameters.Clear();

      string uName = _ServerName;
      if (UniqueToSession) {
        // The session id is appended to the name, e.g. "MyServer" in session 1 becomes
        // "MyServer1", so the client only reaches a server in its own session.
        uName += Process.GetCurrentProcess().SessionId;
      } //if

      try {

        using (NamedPipeClientStream client = new NamedPipeClientStream(uName)) {

          client.Connect(ConnectTimeOut);

          // The server takes the first "command" and "returnrequired" names as control values, so
          // parameters using those names are not seen as parameters.
          ArchiveFormatter.WriteVariable(client, "Command", Command);
          // ReturnRequired is only written when true, because the server treats a missing value as
          // false.
          if (ReturnRequired) {
            ArchiveFormatter.WriteVariable(client, "ReturnRequired", ReturnRequired.ToString());
          } //if

          ArchiveFormatter.WriteVariableList(client, Parameters, "*end*");

          // With no reply wanted, success only means the bytes were written, not that the server
          // ran the command.
          if (!ReturnRequired) {
            _Success = true;
            return true;
          } //if

          // This blocks until the server replies with its terminated list; the connect timeout
          // does not cover this read.
          List<KeyValuePair<string, string>> reply = ArchiveFormatter.ReadVariableList(client);

          bool? moSuccess = null;

          foreach (KeyValuePair<string, string> kv in reply) {

            string lName = kv.Key.ToLower();
            string rValue = kv.Value;
            // Only the first "success" is taken; later ones, and those after the first
            // "returnmessage", drop into ReturnParameters.
            if ((lName == "success") && (moSuccess == null)) {

              //since "Success" must be in this list, but must only be processed here, it means that the remote cannot send more than one
              moSuccess = StrTools.ToBool(kv.Value);

            } else if ((lName == "returnmessage") && (_ReturnMessage == null)) {

              //as with "Success", "ReturnMessage" must be sent but only processed here
              _ReturnMessage = kv.Value;

            } else {

              //ok this deals with remote sending duplicate keys/name, this is valid since we are passing via a Dictionary
              object v;
              // Keys are lowered, so names differing only in case merge; a repeated name turns its
              // value into a List<string>, e.g. "a=1","A=2" gives ["1","2"].
              if (ReturnParameters.TryGetValue(lName, out v)) {
                List<string> lv;
                if (v is List<string>) {
                  //this is  the "object" translates to a list, add to the list then
                  lv = (List<string>)v;
                  lv.Add(rValue);
                } else {
                  //the "object" translates to something else, convert the "object" to a "List" and replace the "object" with the "list"
                  lv = new List<string>();
                  lv.Add(v.ToString());
                  lv.Add(rValue);
                  ReturnParameters[lName] = lv;
                } //if-else
              } else {
                //this is the normal case, just add it to the Dictionary, the "value" is a common "object" or "string"
                ReturnParameters.Add(lName, rValue);
              } //if-else
            } //if-else
          } //next kv

          // If the server sent no "success", Success stays false even though the call returns
          // true.
          if (moSuccess != null) {
            //"Success" has been sent back, so take the remote result
            _Success = moSuccess.Value;
          } //if
        } //using

        // True means the exchange completed; the command's outcome is in Success.
        return true;

      } catch {
        // Any failure, such as timeout, a closed pipe or a truncated reply, is reported only as
        // false.
        return false;
      } //catch-block   

    } //SendCommand

    /// <summary>
    /// This parameter is set only after SendResult is successful
    /// </summary>
    public bool Success {
      get { return _Success; }
    } //Success

    /// <summary>
    /// This parameter is set only after SendResult is successful and ReturnParameters are returned
    /// </summary>
    public string ReturnMessage {
      get { return _ReturnMessage; }
    } //_ReturnMessage

    /// <summary>
    /// This parameter is set only after SendResult is successful and ReturnRequired are returned
    /// </summary>
    public Dictionary<string, object> ReturnParameters {
      get { return _ReturnParameters; }
    } //ReturnParameters

  } //NamedPipeCmdClient

} //TORTALIX.General
