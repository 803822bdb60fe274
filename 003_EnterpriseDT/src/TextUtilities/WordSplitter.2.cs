/*
 * Splits text on whitespace and drops empty pieces, so "a  b" gives "a" and "b"; null text throws.
 */
using System;
using System.Collections;

namespace TextUtilities
{
	internal class WordSplitter
	{
		public static string[] SplitWords(string text){
			ArrayList list = new ArrayList(text.Split(null));
			for(int i = list.Count-1;i>=0;i--)
				if(((string) list[i]).Trim().Length == 0)
					list.RemoveAt(i);

			return (string[]) list.ToArray(typeof(string));
		}

	}
}
