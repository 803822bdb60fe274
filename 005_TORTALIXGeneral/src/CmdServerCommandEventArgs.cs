using System;
using System.Collections.Generic;

namespace TORTALIX.General {
  /// <summary>
  /// You will recive an instance of this class when the user hoos to a "NamedPipeCmdServer" event "Command" and you are expected to consume
  /// the command and possible produce a result
  /// </summary>
  /// <seealso cref="NamedPipeCmdClient"/>
  /// <seealso cref="NamedPipeCmdServer"/> 
  public class CmdServerCommandEventArgs : EventArgs {

    private string _Command;
    private Dictionary<string, object> _Parameters;
    private bool _ReturnRequired;

    private bool _Success;
    private string _ReturnMessage;
    private List<KeyValuePair<string, string>> _ReturnParameters;
    private bool _EndServer;

    /// <summary>
    /// Should only be called internally by the library
    /// </summary>
    /// <param name="Command"></param>
    /// <param name="Parameters"></param>
    /// <param name="ReturnRequired"></param>
    public CmdServerCommandEventArgs(string Command, Dictionary<string, object> Parameters, bool ReturnRequired) {
      // The dictionary is passed on as built by the server: keys are lower case, and values are a
      // string or a List<string> for repeated names.
      _Command = Command;
      _Parameters = Parameters;
      _ReturnRequired = ReturnRequired;
    } //CmdServerCommandEventArgs

    /// <summary>
    /// This parameter is set by the client library to the Command of the client, you should handle the command that the remote application / device supports
    /// and if it does not support the command you can optionally return an error message, but must return at least Sucess is if that command failed.
    /// </summary>
    public string Command { get { return _Command; } }

    /// <summary>
    /// This parameter is also set by the client library, from the items supplied by the remote, this should provide you with all the usefulness 
    /// you need to fullfil the command.  The dictionary should always contain a Key/value to each have the same type
    /// </summary>
    public Dictionary<string, object> Parameters { get { return _Parameters; } }

    /// <summary>
    /// This read only property, is set to true if the response of this object must be returned back to the remote device, false otherwise.  If you do not wish to return a value then
    /// set EndServer and the command Connection will be closed.
    /// </summary>
    public bool ReturnRequired { get { return _ReturnRequired; } }

    /// <summary>
    /// You must use this property to indicate to the remote application/device whether it was successful in effecting the require change or state from a command.  This favorite parameter
    /// in both the return value and "return message"
    /// </summary>
    public bool Success { get { return _Success; } set { _Success = value; } }

    /// <summary>
    /// You may expand upon the result (success or failure) by adding a "return message", perhaps indicating some certain type of error, or success messages, it is up to you how you want to use this.  Default is null nothing is transmitted to the remote device
    /// </summary>
    public string ReturnMessage { get { return _ReturnMessage; } set { _ReturnMessage = value; } }

    /// <summary>
    /// You may add parameters to return to remote perhaps initaiated the command or "Event" any parameters are value, the remote device should not bother itself with any information it does not need
    /// </summary>
    public List<KeyValuePair<string, string>> ReturnParameters { get { return _ReturnParameters; } set { _ReturnParameters = value; } }

    /// <summary>
    /// Helper to add a return parameter
    /// </summary>
    /// <param name="Name">This is the name of the parameter to be returned</param>
    /// <param name="Value">this is the value of the parameter to be returned</param>
    public void AddReturnParameter(string Name, string Value) {
      // The list is created on the first add; until then it is null and the reply holds only
      // Success and ReturnMessage.
      if (ReturnParameters == null) { ReturnParameters = new List<KeyValuePair<string, string>>(); }
      // Duplicate names are allowed and are sent in order; the client merges them into a
      // List<string>.
      ReturnParameters.Add(new KeyValuePair<string, string>(Name, Value));
    } //AddReturnParameter

    /// <summary>
    /// Set this to true, and the "NamedPipeCmdServer" will end it run, closing down the server and / or pipe
    /// </summary>
    public bool EndServer { get { return _EndServer; } set { _EndServer = value; } }

  } //CmdServerCommandEventArgs

} //TORTALIX.General
