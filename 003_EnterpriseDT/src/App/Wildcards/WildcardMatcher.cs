/*
 * Decides whether a text matches a glob pattern by recursing over two offsets, one into the
 * pattern and one into the text. IsMatch starts both at zero, and each MatchFrom call handles one
 * pattern element before recursing on the rest. It supports * (any run), ? (one character), {a,b}
 * alternation, [..] classes with ranges and backslash escapes. Plain characters must be equal, so
 * matching is case-sensitive.
 */
using System;

namespace App.Wildcards
{
	/// <summary>
	/// Matches strings against glob expressions.
	/// </summary>
	internal class WildcardMatcher
	{
        internal bool IsMatch(String haystack, String needle)
        {
            return MatchFrom(haystack, 0, needle, 0);
        }

        /// <summary>
        /// Recursive glob comparison.
        /// </summary>
        /// <param name="haystack">The glob expression</param>
        /// <param name="s1off">Offset into the glob expression</param>
        /// <param name="needle">The text to be matched</param>
        /// <param name="s2off">Offset into the text</param>
        /// <returns>True if the text matches the glob expression</returns>
        private bool MatchFrom(String haystack, int s1off, 
            String needle, int s2off)
        {
            // Pattern used up: a match only if the text is used up too.
            if (s1off == haystack.Length)
                return s2off == needle.Length;
            // Text used up while pattern remains: only a '*' can still match the empty remainder.
            if (s2off == needle.Length && haystack[s1off] != '*')
                return false;

            switch (haystack[s1off]) 
            {
                case '*':
                    s1off++;
                    if (s1off >= haystack.Length)  // trailing * matches the rest
                        return true;
                    // Tries the rest of the pattern at each text offset, shortest run first; for
                    // "*.txt" against "a.txt", offset 0 fails and offset 1 matches. Fails once the
                    // attempt at the text's end has failed.
                    while (true)
                    {
                        if (MatchFrom(haystack, s1off, needle, s2off))
                            return true;
                        if (s2off == needle.Length)
                            return false;
                        s2off++;
                    }

                // Consumes one character of each; the empty-text case was already rejected above.
                case '?':
                    s1off++;
                    s2off++;
                    return MatchFrom(haystack, s1off, needle, s2off);

                case '{':  // glob alternation {*.txt,*.htm,*.html}
                    try
                    {
                        // Each comma-separated alternative between '{' and the first following '}'
                        // is joined with the pattern after '}' and matched from its start against
                        // the remaining text; "{*.txt,*.htm}" against "a.htm" fails on "*.txt" and
                        // matches "*.htm". Without a closing brace the match fails.
                        int endIdx = haystack.IndexOf('}', s1off);
                        s1off++;
                        if (endIdx > 0)
                        {
                            String[] globs = haystack.Substring(
                                s1off, endIdx-s1off).Split(',');
                            foreach (String glob in globs)
                            {
                                String expr = glob + haystack.Substring(endIdx + 1);
                                if (MatchFrom(expr, 0, needle, s2off))
                                    return true;
                            }
                        }
                    }
                    catch(IndexOutOfRangeException)
                    {
                        return false;
                    }
                    
                    return false;

                case '[':
                    try 
                    {
                        // Walks the class members until ']' or a member equal to the text
                        // character; "x-y" is a range, so "[a-c]" accepts 'b' because 'a' <= 'b'
                        // <= 'c'.
                        s1off++;
                        char ch = needle[s2off];
                        char mch = haystack[s1off];
                        while (mch != ']') 
                        {
                            if (mch == ch)
                                break;
                            s1off++;
                            char next = haystack[s1off];
                            if (next == '-') 
                            {
                                s1off++;
                                if (mch <= ch && ch <= haystack[s1off])
                                    break;
                                s1off++;
                                next = haystack[s1off];
                            }
                            mch = next;
                        }
                        // Reached ']' without a hit, so the character is not in the class.
                        if (mch == ']')
                            return false;
                        // Skips past the closing ']' and consumes the matched text character.
                        s1off = haystack.IndexOf(']', s1off) + 1;
                        if (s1off <= 0) 
                            return false;
                        s2off++;
                    } 
                    catch(IndexOutOfRangeException)
                    {
                        // An unterminated class runs off the pattern's end and fails the match.
                        return false;
                    }
                    return MatchFrom(haystack, s1off, needle, s2off);

                case '\\':
                    // Drops the backslash so the next character falls through to the literal
                    // comparison below; a trailing backslash cannot match.
                    s1off++;
                    if (s1off >= haystack.Length)  
                        return false;
                    break;
                    
                default:  
                    break;
            }
            
            // Literal comparison, also reached by escaped characters.
            if (haystack[s1off] == needle[s2off]) 
            {
                s1off++;
                s2off++;
                return MatchFrom(haystack, s1off, needle, s2off);
            }

            return false;
        }
    }
}
