/*
 * Declares a contract for checking a signature against a block of data, with no return value.
 */
namespace App.Security
{
	internal interface ISignatureVerifier
	{
		void Verify(byte[] data, byte[] signature);
	}
}
