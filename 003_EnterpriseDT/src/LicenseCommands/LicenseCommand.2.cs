/*
 * Implements the license script command, which may run without a connection. Given exactly two
 * whitespace-separated arguments, it replaces the engine's license. It then reports the current
 * license as trial or production and whether it has expired.
 */
using System.Text;
using EnterpriseDT.Net.Ftp;
using EnterpriseDT.Net.Ftp.Script;
using EnterpriseDT.Util.License;
namespace LicenseCommands
{
	internal class LicenseCommand : ScriptCommand
	{
		public LicenseCommand()
		{
			MustBeConnected = false;
		}
		public override CommandResult Execute(ScriptEngine engine, ExFTPConnection connection, string command, string args)
		{
			if (args.Trim().Length > 0)
			{
				// An empty separator array splits on whitespace; a doubled space yields an empty
				// entry, and any count other than two keeps the existing license.
				string[] array = args.Split(new char[0]);
				if (array.Length == 2)
				{
					engine.LicenseProperties = new LicenseProperties(array[0], array[1]);
				}
			}
			StringBuilder stringBuilder = new StringBuilder();
			LicenseProperties licenseProperties = engine.LicenseProperties;
			if (licenseProperties != null)
			{
				System.DateTime expiryDate = licenseProperties.ExpiryDate;
				string text = expiryDate.ToString();
				string text2 = "Production licence";
				// The label becomes trial when lM7rK7SZc3r returns true.
				if (licenseProperties.lM7rK7SZc3r())
				{
					text2 = "Trial licence";
				}
				stringBuilder.Append(text2);
				// An expiry earlier than the local current time is reported as expired instead of
				// showing the date.
				if (licenseProperties.ExpiryDate.CompareTo(System.DateTime.Now) < 0)
				{
					stringBuilder.Append(" has expired");
				}
				else
				{
					stringBuilder.Append(" expires ").Append(text);
				}
			}
			else
			{
				stringBuilder.Append("No license found");
			}
			return new CommandResult(null, stringBuilder.ToString());
		}
		public override string HelpMessage()
		{
			return "license (licence) - display license details.";
		}
	}
}
