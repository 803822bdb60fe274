/*
 * Yields items in random order, drawing each position from the items not yet yielded, using one
 * lazily created SecureRandom2; ShuffleString applies this to a string's characters.
 */
namespace Randomization
{
    using Randomness;
    using System.Collections.Generic;
    using System.Linq;

    internal static class ShuffleExtensions
    {
        private static readonly System.Lazy<SecureRandom2> Random = new System.Lazy<SecureRandom2>(() =>
        {
            return new SecureRandom2();
        });
        
        public static IEnumerable<T> Shuffle<T>(this IEnumerable<T> source)
        {
            var array = source.ToArray();

            for (var i = 0; i < array.Length; ++i)
            {
                // The upper bound is exclusive, so the pick comes only from the unyielded tail [i,
                // Length).
                var randomIndex = Random.Value.NextInRange(i, array.Length);

                yield return array[randomIndex];
                // Moves the unpicked item at i into the taken slot: for [a,b,c], picking 2 yields
                // c and leaves [a,b,a], and the next pick is then between b and a.
                array[randomIndex] = array[i];
            }
        }

        public static string ShuffleString(this string source)
        {
            return new string(source.Shuffle<char>().ToArray());
        }
    }
}
