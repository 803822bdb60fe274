namespace SocksUtilityTypes
{
    internal sealed class SocksUtility
    {
        /// <summary>
        /// A private constructor makes the class non-instantiable.
        /// </summary>
        private SocksUtility()
        {
            // private ctor to prevent instantiation
        }
    }
}
