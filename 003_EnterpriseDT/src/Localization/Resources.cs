#pragma warning disable 1591
using System.Resources ;


namespace Localization
{
	/// <summary>
	/// Utilities for accessing localized resources.
	/// </summary>
	internal class Resources
	{
		private static ResourceManagers.StringResourceManager store;

		/// <summary>
		/// Returns the value of the specified string resource.
		/// </summary>
		public static string GetString(string key)
		{
			if( store == null )
				EnsureResourceStore() ;
			return store.GetString( key ) ;
		}
		public static void EnsureResourceStore(){
			// Loads the "strings" resources of this assembly. Calling it again replaces the cached
			// store.
			store = new ResourceManagers.StringResourceManager("strings", typeof(Resources).Assembly) ;
		}
	}
}
