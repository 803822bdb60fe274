/*
 * Turns a name plus accompanying bytes into a ResolvedAddress result.
 */
namespace Resolvers
{
    internal interface IAddressResolver
    {
        Results.ResolvedAddress Resolve(byte[] data, string name);
    }
}
