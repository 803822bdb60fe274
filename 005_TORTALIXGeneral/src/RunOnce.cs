using System;
using System.Threading;
using System.Windows.Forms;

namespace TORTALIX.General {
  /// <summary>
  /// This class can be used to stop a user running multiple instance of the same program, after a call to CanRun, if "False" is returned then you should exit.
  /// Beware that of executing time consuming instructions prior to call CanRun, since if another instance is already running the time consuming instruction
  /// will proced the "CanRun" method call.
  /// </summary>
  /// <seealso cref="CanRun"/>
  /// <seealso cref="Mutex"/>
  public static class RunOnce {

    private static Mutex _Mutex;

    /// <summary>
    /// This method can be called to determine if another instance of same program is already running, if this method returns False you should exit
    /// otherwise you should continue to run.
    /// </summary>
    /// <param name="MutexName">This is the name of the Mutex to use to determine if another instance is already running</param>
    /// <returns>True is no other instance is running, false otherwise</returns>
    public static bool CanRun(string MutexName) {
      bool ret;
      // The mutex is kept in a static field so it is not collected and released while the program
      // runs. Ownership is requested at creation; ret is false when another process already made
      // it.
      _Mutex = new Mutex(true, MutexName, out ret);
      return ret;
    } //CanRun

    /// <summary>
    /// This method can be called to determine if another instance of same program is already running, uses the Application.ProductName as the name for the Mutex
    /// if this method returns False you should exit, otherwise you should continue to run
    /// </summary>
    /// <returns>True is no other instance is running, false otherwise</returns>
    public static bool CanRun() {
      // Spaces are removed from the product name, e.g. "My Tool" gives "MyToolMutex".
      return CanRun(Application.ProductName.Replace(" ", "") + "Mutex");
    } //CanRun

  } //RunOnce

} //TORTALIX.General
