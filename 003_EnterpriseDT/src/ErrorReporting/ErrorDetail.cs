/*
 * Holds an error code with its message and formats both as one string.
 */
namespace ErrorReporting
{
	internal class ErrorDetail
	{
		private int code;
		private string message;

		internal ErrorDetail(int code, string message)
		{
			this.code = code;
			this.message = message;
		}

		/// <summary>
		/// Code 5 with message "Bad tag" gives "Bad tag [errorcode=5]".
		/// </summary>
		public override string ToString() => $"{this.message} [errorcode={this.code}]";
	}
}
