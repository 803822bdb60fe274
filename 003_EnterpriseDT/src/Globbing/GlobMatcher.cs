/*
 * Decides whether a whole string matches a glob pattern by walking both with two indexes,
 * recursing to backtrack on '*' and to try each '{a,b}' alternative; '?' takes any one character,
 * '[...]' a character set or range, and a backslash makes the next pattern character literal.
 */
using System;

namespace Globbing {
	/// <summary>
	/// GlobExpression Matches are used to break up a path according to filters defined by the user.  An example of this would be to take user input of *.json to capture all json files within a file structure.
	/// </summary>
	internal class GlobMatcher {

		internal bool Match(string glob, string stringToMatch) {
			return Match(glob, 0, stringToMatch, 0);
		}

		// ReSharper disable once CognitiveComplexity
		private bool Match(string glob, int globIndex, string str,
			int strIndex) {
			int num;
			while (true) {
				// A match needs both ends reached together, so leftover string fails.
				if (globIndex == glob.Length) return strIndex == str.Length;
				if (strIndex == str.Length && glob[globIndex] != '*') return false;
				switch (glob[globIndex]) {
					case '*':
						globIndex++;
						if (globIndex >= glob.Length) return true;
						while (true) {
							// Tries the rest of the pattern at each later start, e.g. "*.json" on
							// "a.json" fails at 0 and succeeds at 1.
							if (Match(glob, globIndex, str, strIndex)) return true;
							if (strIndex == str.Length) return false;
							strIndex++;
						}
					case '?':
						globIndex++;
						strIndex++;
						continue;
					case '{':
						try {
							num = glob.IndexOf('}', globIndex);
							globIndex++;
							if (num > 0) {
								var strArrays = glob.Substring(globIndex, num - globIndex).Split(new[] { ',' });
								foreach (var str1 in strArrays) {
									// Each alternative is joined to the pattern after '}', so
									// "{a,b}c" tries "ac" then "bc".
									var str2 = str1 + glob.Substring(num + 1);
									if (Match(str2, 0, str, strIndex)) return true;
								}

								return false;
							}

							return false;
						} catch (IndexOutOfRangeException) {
							return false;
						}
					case '[':
						try {
							globIndex++;
							var currentStrValue = str[strIndex];
							var positionStrValue = glob[globIndex];
							while (true) {
								if (positionStrValue == ']') return false;
								if (positionStrValue == currentStrValue)
									break;
								globIndex++;
								var str1 = glob[globIndex];
								if (str1 == '-') {
									globIndex++;
									// Range test, e.g. "[a-c]" accepts 'b' since 'a' <= 'b' <=
									// 'c'.
									if (positionStrValue <= currentStrValue && currentStrValue <= glob[globIndex])
										break;

									globIndex++;
									str1 = glob[globIndex];
								}

								positionStrValue = str1;
							}

							// A missing ']' gives -1 here, which becomes 0 and fails below.
							globIndex = glob.IndexOf(']', globIndex) + 1;
							if (globIndex <= 0) return false;
							strIndex++;
							continue;
						} catch (IndexOutOfRangeException) {
							return false;
						}
					case '\\':
						globIndex++;
						if (globIndex >= glob.Length) return false;
						// The escaped character then takes the literal comparison below.
						break;
				}

				if (glob[globIndex] != str[strIndex])
					return false;
				globIndex++;
				strIndex++;
			}
		}
	}
}
