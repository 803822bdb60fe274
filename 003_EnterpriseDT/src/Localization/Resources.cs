#pragma warning disable 1591
using System.Resources ;


namespace Localization
{
	/// <summary>
	/// Utilities for accessing localized resources.
	/// </summary>
	internal class Resources
	{
		private static Gu5QPT31pEeRIhhKe4J.Abf7ON3jNIqhvDb5rVL store;

		/// <summary>
		/// Returns the value of the specified string resource.
		/// </summary>
		public static string GetString(string key)
		{
			if( store == null )
				EnsureResourceStore() ;
			return store.ady( key ) ;
		}
		public static void EnsureResourceStore(){
			// Loads the "strings" resources of this assembly. Calling it again replaces the cached
			// store.
			store = new Gu5QPT31pEeRIhhKe4J.Abf7ON3jNIqhvDb5rVL("strings", typeof(Resources).Assembly) ;
		}
	}
}
