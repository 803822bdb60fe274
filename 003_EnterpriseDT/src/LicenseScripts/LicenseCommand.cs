using EnterpriseDT.Net.Ftp.Script;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Util.License;

using System.Text;

namespace LicenseScripts
{
	/// <summary>
	/// Defines a client side custom command called license.
	/// This command provides an interface to the license
	/// for scripting purposes.
	/// </summary>
	internal class LicenseCommand : ScriptCommand
	{
        /// <summary> Constructs a LicenseCommand object.
		/// Override the require connection property to avoid
		/// illegal state errors when the license command is
		/// issued (if this is not overridden, a not connected
		/// exception will be thrown when the execute is invoked) since
		/// this does not require a server transaction.
		/// </summary>
		public LicenseCommand() 
		{
			// The command needs no server transaction, so it runs without a connection.
			MustBeConnected = false;
		}

		/// <summary> Sets the license when two whitespace delimited
		/// arguments are given, then reports the license type and
		/// whether it has expired or when it expires.
		/// </summary>
        public override CommandResult Execute(ScriptEngine engine, ExFTPConnection conn, string cwd, string args)
		{		
			if (args.Trim().Length > 0)
			{
                // Splitting on an empty char array splits on whitespace. Consecutive spaces create
                // empty entries, which changes the count.
                string[] license_details = args.Split(new char[0]);
                // new license
                if (license_details.Length == 2)
                {
                    engine.LicenseProperties = new LicenseProperties(license_details[0], license_details[1]);
                }
			}

			// construct message
			StringBuilder msg = new StringBuilder();
            LicenseProperties license = engine.LicenseProperties;

            if (license != null)
            {
                string license_type = "Production licence";
                if (((LicenseProperties)license).iykkX1DZj())
                {
                    license_type = "Trial licence";
                }
                msg.Append(license_type);
                // Compares against local time; an expiry exactly now counts as not expired.
                if (((LicenseProperties)license).ExpiryDate.CompareTo(System.DateTime.Now) < 0)
                {
                    msg.Append(" has expired");
                }
                else
                {
                    // The date is formatted with the current culture.
                    msg.Append(" expires ").Append(((LicenseProperties)license).ExpiryDate.ToString());
                }
            }
            else
            {
                msg.Append("No license found");
            }

			// The first value is null here, unlike mkdir, which sets both.
			return new CommandResult(null, msg.ToString());
		}

		/// <summary> defines the help message.</summary>
		public override string HelpMessage()
		{
			return "license (licence) - display license details.";
		}
	}
}
