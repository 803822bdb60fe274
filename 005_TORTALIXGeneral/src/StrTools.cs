using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace TORTALIX.General
{
    // ----------------------------------------------------------------------
    // Functions for working with string
    // ----------------------------------------------------------------------
    public static class StrTools
    {

        // --------------------------------------------------------------
        // String padding
        // --------------------------------------------------------------
        #region Padding

        public static string LeftJustify(string Text, int Width, char PadChar = ' ')
        {
            // Text longer than Width is cut to Width characters, so every padding method always
            // returns exactly Width characters.
            if (Text.Length > Width) return Text.Substring(0, Width);
            else return Text + Repeat(PadChar.ToString(), Width - Text.Length);
        }

        public static string RightJustify(string Text, int Width, char PadChar = ' ')
        {
            if (Text.Length > Width) return Text.Substring(0, Width);
            else return Repeat(PadChar.ToString(), Width - Text.Length) + Text;
        }

        public static string Center(string Text, int Width, char PadChar = ' ')
        {
            if (Text.Length > Width) return Text.Substring(0, Width);
            else return LeftJustify(Repeat(PadChar.ToString(), (Width - Text.Length) / 2) + Text, Width, PadChar);
        }

        #endregion



        // --------------------------------------------------------------
        // Splitting text and extracting text
        // --------------------------------------------------------------
        #region Split, extract text elements

        public static string[] Split(string Value, string Delimiter = ",", bool RemoveEmptyEntries = true, bool TrimItems = true)
        {
            StringSplitOptions SplitOptions = StringSplitOptions.None;
            if (RemoveEmptyEntries) SplitOptions = StringSplitOptions.RemoveEmptyEntries;

            // A null Delimiter splits on whitespace in String.Split.
            string[] Split = Value.Split(new string[] { Delimiter }, SplitOptions);

            if (TrimItems)
            {
                for (int i = 0; i < Split.Length; i++)
                {
                    Split[i] = Split[i].Trim();
                }
            }
            return Split;
        }

        public static string[] SplitIntoLines(string Text)
        {
            List<string> List = new List<string>();
            // Splitting on LF and removing a trailing CR handles both LF and CRLF line endings. A
            // lone CR is not treated as a break.
            foreach (string CurrentLine in Text.Split('\n'))
            {
                List.Add(CurrentLine.TrimEnd('\r'));
            }
            return List.ToArray();
        }

        // Return the string in a list of strings at a given index
        public static string ExtractStr(string Value, string Delimiter, int ItemNo)
        {
            var Split = Value.Split(new string[] { Delimiter }, StringSplitOptions.None);
            // An out-of-range item gives an empty string, and a negative ItemNo throws.
            if (ItemNo < Split.Length) return Split[ItemNo];
            else return string.Empty;
        }

        public static string Left(String Text, int Count)
        {
            //  cannot have more characters in the result than in the text, so it must be all remaining text...
            if (Count > Text.Length) Count = Text.Length;

            return Text.Substring(0, Count);
        }

        public static string Right(String Text, int Count)
        {
            int Start = Text.Length - Count;
            // A Count larger than the text returns the whole text.
            if (Start < 0) Start = 0;
            return Text.Substring(Start, Text.Length - Start);
        }

        public static string Mid(string Text, int Start, int Count)
        {
            if (Start < 0) Start = 0;

            // A start past the end gives an empty string, and a Count that overruns the end is
            // clamped to the remaining characters.
            if (Start > Text.Length) return String.Empty;

            // check if left has exceeded end of string.
            //  shorten Length if it does...
            if ((Start + Count) > Text.Length) Count = Text.Length - Start;
            if (Count < 0) Count = 0;

            return Text.Substring(Start, Count);
        }

        public static string TextBeforeItem(string Text, string Item, bool ReturnAllIfItemNotFound = false)
        {
            // IndexOf(string) uses culture-sensitive comparison.
            int Index = Text.IndexOf(Item);
            if (Index < 0)
            {
                if (ReturnAllIfItemNotFound) return Text; else return string.Empty;
            }

            return StrTools.Left(Text, Index);
        }

        public static string TextAfterItem(string Text, string Item, bool ReturnAllIfItemNotFound = false)
        {
            int Index = Text.IndexOf(Item);
            if (Index < 0)
            {
                if (ReturnAllIfItemNotFound)
                    return Text;
                else
                    return string.Empty;
            }

            Index += Item.Length;

            // Returns the text after the first occurrence of Item, not including Item itself.
            return Text.Substring(Index, Text.Length - Index);
        }

        public static string TextAfterLastItem(string Text, string Item, bool ReturnAllIfItemNotFound = false)
        {
            int Index = Text.LastIndexOf(Item);
            if (Index < 0)
            {
                if (ReturnAllIfItemNotFound)
                    return Text;
                else
                    return string.Empty;
            }

            Index += Item.Length;

            // Returns the text after the last occurrence, so "a.b.c" with "." gives "c".
            return Text.Substring(Index, Text.Length - Index);
        }

        #endregion



        // --------------------------------------------------------------
        // Trimming
        // --------------------------------------------------------------
        #region Trimming

        // Trim extended - will trim repear occurrences of text at the start and end of a string
        public static string Trim(string Text, string TrimText, bool CaseSensitive = true)
        {
            return TrimEnd(TrimStart(Text, TrimText, CaseSensitive), TrimText, CaseSensitive);
        }

        public static string TrimStart(string Text, string TrimText, bool CaseSensitive = true)
        {
            if (TrimText == string.Empty) return Text;

            if (CaseSensitive)
            {
                // Repeated prefixes are all removed, so "xxxa" trimmed of "x" gives "a". The
                // empty-text check above prevents an endless loop.
                while (Text.StartsWith(TrimText))
                {
                    Text = Right(Text, Text.Length - TrimText.Length);
                }
            }
            else
            {
                TrimText = TrimText.ToLower();
                // Lower-casing is culture-sensitive and assumes the lowered text keeps the same
                // length when slicing the original.
                while (Text.ToLower().StartsWith(TrimText))
                {
                    Text = Right(Text, Text.Length - TrimText.Length);
                }
            }
            return Text;
        }

        public static string TrimEnd(string Text, string TrimText, bool CaseSensitive = true)
        {
            if (TrimText == string.Empty) return Text;

            if (CaseSensitive)
            {
                while (Text.EndsWith(TrimText))
                {
                    // Repeated suffixes are all removed, so "abcc" trimmed of "c" gives "ab".
                    Text = Left(Text, Text.Length - TrimText.Length);
                }
            }
            else
            {
                TrimText = TrimText.ToLower();
                while (Text.ToLower().EndsWith(TrimText))
                {
                    Text = Left(Text, Text.Length - TrimText.Length);
                }
            }
            return Text;
        }

        #endregion



        // ----------------------------------------------------------------------
        // Count and repeat
        // ----------------------------------------------------------------------
        #region Count, repeat

        public static string Repeat(string Value, int Count)
        {
            StringBuilder Text = new StringBuilder();
            for (int i = 0; i < Count; i++)
            {
                Text.Append(Value);
            }
            return Text.ToString();
        }

        // Return a count of how many occurrences of a string Search are in another string Text
        public static int Count(string Text, string Search)
        {
            int Start = 0;
            int Count = 0;
            while (Start > -1)
            {
                // The search continues after the end of each match, so matches do not overlap:
                // "aaaa" contains "aa" twice. An empty Search string would never advance.
                Start = Text.IndexOf(Search, Start);
                if (Start > -1)
                {
                    Count++;
                    Start += Search.Length;
                }
            }
            return Count;
        }

        #endregion



        // --------------------------------------------------------------
        // Wrapping text to lines of maximum width
        // --------------------------------------------------------------
        #region Wrap

        public static IEnumerable<string> Wrap(string Text, int MaxWidth, string LinePrefix = null)
        {
            if (LinePrefix == null) LinePrefix = string.Empty;
            // Each line must fit the prefix plus at least one character; otherwise no progress
            // could be made.
            if (MaxWidth < LinePrefix.Length + 1) throw new Exception("MaxWidth is to narrow");

            StringBuilder Line = new StringBuilder(LinePrefix);
            Stack<char> Stack = new Stack<char>();
            // The text is pushed in reverse so Pop returns characters in order, and a partly
            // filled word can be pushed back when a line is broken.
            for (int pos = Text.Length - 1; pos >= 0; pos--) Stack.Push(Text[pos]);
            Text = null;

            // Remove whitespace at the start of the text
            while (Stack.Count > 0 && char.IsWhiteSpace(Stack.Peek()) && Stack.Peek() != '\r' && Stack.Peek() != '\n')
            {
                Stack.Pop();
            }

            // Process each character in the text
            while (Stack.Count > 0)
            {
                // Fill the line until the maximum width is reached
                bool ContainsWhitespace = false;
                while (Stack.Count > 0 && Line.Length < MaxWidth && Stack.Peek() != '\r' && Stack.Peek() != '\n')
                {
                    Line.Append(Stack.Pop());
                    if (char.IsWhiteSpace(Line[Line.Length - 1])) ContainsWhitespace = true;
                }

                // The final line is emitted only if it is non-empty. Because the line already
                // holds the prefix, a trailing text that reduces to only the prefix is still
                // emitted (trimmed).
                if (Stack.Count == 0)
                {
                    // last line
                    if (Line.Length > 0) yield return Line.ToString().TrimEnd();
                }
                else
                if (Stack.Peek() == '\r' || Stack.Peek() == '\n')
                {
                    // This char is a carriage return or newline
                    yield return Line.ToString().TrimEnd();

                    // Reset the line
                    Line.Length = 0;
                    Line.Append(LinePrefix);

                    // handle a carraige return and/or newline
                    if (Stack.Peek() == '\r')
                    {
                        Stack.Pop();
                        // A CRLF pair counts as one line break; a lone CR or LF also counts as
                        // one.
                        if (Stack.Count > 0 && Stack.Peek() == '\n') Stack.Pop();
                    }
                    else
                    {
                        Stack.Pop();
                    }
                }
                else
                {
                    // We need to move a partial word back to the text stack
                    if (!char.IsWhiteSpace(Line[Line.Length - 1]) && !char.IsWhiteSpace(Stack.Peek()) && ContainsWhitespace)
                    {
                        // We are in the middle of a word - move the rest of the word back to the Stack
                        while (!char.IsWhiteSpace(Line[Line.Length - 1]))
                        {
                            Stack.Push(Line[Line.Length - 1]);
                            Line.Remove(Line.Length - 1, 1);
                        }
                    }

                    yield return Line.ToString().TrimEnd();

                    // Reset the line
                    Line.Length = 0;
                    Line.Append(LinePrefix);
                }

                // Remove whitespace at the start of the next line
                while (Stack.Count > 0 && char.IsWhiteSpace(Stack.Peek()) && Stack.Peek() != '\r' && Stack.Peek() != '\n')
                {
                    Stack.Pop();
                }
            }
        }

        #endregion



        // --------------------------------------------------------------
        // Expanding tabs to spaces
        // --------------------------------------------------------------
        #region Tabs

        // Expand tab characters to spaces using the given tab stops,
        // returning the position of each original character in the expanded text
        public static string ExpandTabs(string Text, int[] TabStops, out int[] CharacterPositions)
        {
            List<int> Positions = new List<int>();
            // Empty text returns early, so an empty tab-stop array does not throw here.
            if (Text == string.Empty)
            {
                CharacterPositions = Positions.ToArray();
                return Text;
            }

            if (TabStops.Length == 0) throw new Exception("There are no tab stops");

            int TabStop = -1;
            int TabStopIndex = 0;
            StringBuilder Result = new StringBuilder();
            foreach (char Char in Text)
            {
                // Each input character is mapped to the column where it starts. A tab maps to its
                // starting column, before the padding.
                Positions.Add(Result.Length);
                if (Char == '\t')
                {
                    // Advance through the tab stops until one lies beyond the current column. A
                    // tab at exactly a stop moves on to the next stop, so a tab always adds at
                    // least one space.
                    while (Result.Length >= TabStop)
                    {
                        TabStop = NextTabStop(TabStops, TabStopIndex, TabStop);
                        TabStopIndex++;
                    }
                    while (Result.Length < TabStop)
                    {
                        Result.Append(" ");
                    }
                }
                else
                {
                    Result.Append(Char);
                }
            }

            CharacterPositions = Positions.ToArray();
            return Result.ToString();
        }

        public static string ExpandTabs(string Text, int[] TabStops)
        {
            int[] CharacterPositions;
            return ExpandTabs(Text, TabStops, out CharacterPositions);
        }

        public static int[] CharacterPositionsExpandingTabs(string Text, int[] TabStops)
        {
            int[] CharacterPositions;
            ExpandTabs(Text, TabStops, out CharacterPositions);
            return CharacterPositions;
        }

        // Beyond the last tab stop, continue with the spacing of the last two tab stops
        private static int NextTabStop(int[] TabStops, int TabStopIndex, int CurrentTabStop)
        {
            if (TabStopIndex < TabStops.Length)
            {
                // Tab stops must be strictly increasing. Past the end, they repeat the last gap:
                // stops {4, 8} continue as 12, 16 and so on. A single stop N repeats every N
                // columns.
                if (TabStops[TabStopIndex] <= CurrentTabStop) throw new Exception("Invalid tab stops");
                CurrentTabStop = TabStops[TabStopIndex];
            }
            else if (TabStops.Length == 1)
            {
                CurrentTabStop += TabStops[0];
            }
            else
            {
                CurrentTabStop += TabStops[TabStops.Length - 1] - TabStops[TabStops.Length - 2];
            }
            return CurrentTabStop;
        }

        #endregion



        // --------------------------------------------------------------
        // Identifier <-> Text name conversion
        // --------------------------------------------------------------
        #region Identifier<->Text name conversion

        // This will convert a value like "PlusMinus" or "TaxRateID" to "Plus Minus" or "Tax Rate ID"
        public static string IdentifierToNiceName(string IdentifierName, bool LowerCaseFollowingWords)
        {
            if (IdentifierName.Length == 0) return string.Empty;

            StringBuilder Name = new StringBuilder();
            int Start = 0;
            // A single leading underscore is skipped, so "_TaxRate" gives "Tax Rate".
            if (IdentifierName[0] == '_') Start = 1;
            char Char, NextChar;
            char LastChar = ' ';
            for (int i = Start; i < IdentifierName.Length; i++)
            {
                Char = IdentifierName[i];
                bool FollowingCharIsPresent = i < IdentifierName.Length - 1;
                if (FollowingCharIsPresent) NextChar = IdentifierName[i + 1]; else NextChar = ' ';
                if (i == Start)
                {
                    Name.Append(Char.ToString().ToUpper());
                }
                else if (Char == '-' || Char == '_')
                {
                    // A separator followed by an uppercase letter produces two spaces, because the
                    // capital also starts a new word.
                    Name.Append(" "); // Used to separate words usually analogous to a space
                }
                else if (char.IsNumber(Char) && !char.IsNumber(LastChar) || (char.IsUpper(Char) && !(char.IsUpper(LastChar)) || (char.IsUpper(Char) && FollowingCharIsPresent && !char.IsUpper(NextChar) && !char.IsNumber(NextChar))))
                {
                    Name.Append(" "); // Insert space as we have found a new word (will need first letter to be uppercase too)
                    if (LowerCaseFollowingWords)
                    {
                        // If the next char is uppercase, then we assume this is an acronym, and no need to lowercase it.
                        if (FollowingCharIsPresent && char.IsUpper(NextChar)) Name.Append(Char.ToString());
                        else Name.Append(Char.ToString().ToLower());
                    }
                    else Name.Append(Char.ToString());
                }
                else
                {
                    Name.Append(Char);
                }
                LastChar = Char;
            }
            return Name.ToString();
        }

        public static string IdentifierToNiceName(string IdentifierName)
        {
            return IdentifierToNiceName(IdentifierName, true);
        }

        // Provide a way for application developers to convert arbitrary text into identifiers that can be snippets
        public static string TextToIdentifierName(string Text, string Delimiter, bool LowerCaseFollowingChars)
        {
            StringBuilder Name = new StringBuilder();
            bool LastIsPunctuation = false;
            bool LastIsLower = false;
            bool LastIsNumber = false;
            foreach (Char Char in Text)
            {
                if (char.IsLetterOrDigit(Char))
                {
                    // A new word starts at the beginning of the text, after any non-alphanumeric
                    // character, at a capital or digit after a lowercase letter, or at a capital
                    // after a digit. For example, "tax rate" gives "TaxRate".
                    if (Name.Length == 0 || LastIsPunctuation || ((char.IsUpper(Char) || char.IsNumber(Char)) && LastIsLower) || (char.IsUpper(Char) && LastIsNumber))
                    {
                        // Following punctuation or capital letter, start a new word
                        if (Name.Length > 0 && !string.IsNullOrEmpty(Delimiter)) Name.Append(Delimiter);
                        Name.Append(Char.ToString().ToUpper());
                    }
                    else
                    {
                        if (LowerCaseFollowingChars)
                            Name.Append(Char.ToString().ToLower());
                        else
                            Name.Append(Char);
                    }
                    LastIsPunctuation = false;
                    LastIsLower = char.IsLower(Char);
                    LastIsNumber = char.IsNumber(Char);
                }
                else
                {
                    LastIsPunctuation = true;
                    LastIsLower = false;
                    LastIsNumber = false;
                }
            }
            return Name.ToString();
        }

        public static string TextToIdentifierName(string Text)
        {
            return TextToIdentifierName(Text, string.Empty, false);
        }

        #endregion



        // ----------------------------------------------------------------------
        // Comparision
        // ----------------------------------------------------------------------
        #region Comparison

        // Included function to compare two strings in a more exact way than the standard functions)...
        // Compare, CompareOrdinal: This function accommodates the fact that culture-dependent comparison might not always work exactly as intended. For example, 
        // using the Compare(String, String) and CompareOrdinal(String, String) methods, "Alpha\uFFFF" < "Alpha ​" <  "Alphb", even though the use of culture-sensitive comparison 
        // using the InvariantCulture property produces "Alpha\uFFFF" > "Alpha ​" >  "Alphb". This inconsistency might make it difficult to use string comparison to order strings.
        public static int CompareExact(string Value1, string Value2)
        {
            // Compare uses the current culture; ordinal comparison is used only to break ties
            // between strings that differ but compare equal, so the result is 0 only when the
            // strings are identical.
            int Result = string.Compare(Value1, Value2);

            if (Result == 0 && Value1 != Value2)
            {
                // CompareOrdinal uses the numeric value of each Char in StringA and StringB
                Result = string.CompareOrdinal(Value1, Value2);
                // The ordinal result is reduced to -1 or 1, while a culture compare result is
                // returned as is.
                if (Result < 0)
                {
                    return -1;
                }
                else
                {
                    return 1;
                }
            }
            return Result;
        }

        #endregion



        // ----------------------------------------------------------------------
        // Distance functions
        // ----------------------------------------------------------------------
        #region Distance functions

        // Text1 and Text2 are the texts to be compared
        public static int LevenshteinDistance(string Text1, string Text2)
        {
            int n = Text1.Length;
            int m = Text2.Length;
            // The (n+1) × (m+1) table uses O(n·m) memory.
            int[,] d = new int[n + 1, m + 1];

            // Step 1
            if (n == 0)
                return m;
            if (m == 0)
                return n;

            // Step 2
            int i = 0;
            while (i <= n) d[i, 0] = i++;
            int j = 0;
            while (j <= m) d[0, j] = j++;

            // Step 3
            for (i = 1; i <= n; i++)
            {
                // Step 4
                for (j = 1; j <= m; j++)
                {
                    // Step 5
                    int cost = (Text2[j - 1] == Text1[i - 1]) ? 0 : 1;

                    // Step 6: add the text value at [i + j] with the minimum of the three character counts.
                    d[i, j] = Math.Min(Math.Min(d[i - 1, j] + 1, d[i, j - 1] + 1), d[i - 1, j - 1] + cost);
                }
            }

            // Step 7
            return d[n, m];
        }

        #endregion



        // ----------------------------------------------------------------------
        // Convert to and from numeric or boolean types
        // ----------------------------------------------------------------------
        #region Convert to and from...

        // Will convert "Yes" to True and "No" to False
        // "yes" to True and "no" to False
        // "Y" to True and "N" to False
        // "y" to True and "n" to False
        // "1" to True and "0" to False
        // "True" to True and "False" to False
        // "true" to True and "false" to False
        // "T" to True and "F" to False
        // "t" to True and "f" to False
        // not case sensitive...
        public static bool ToBool(string Value)
        {
            // Any value not in the true list, including an empty string, returns false. A null
            // value throws.
            Value = Value.ToUpper();
            if (Value == "Y" || Value == "YES" || Value == "T" || Value == "TRUE" || Value == "1")
                return true;
            else
                return false;
        }

        // Use the following to provide a localized conversion from bool to string (The only time the default is used
        // is when the localized info is not available)
        public static string BoolToStr(bool Value, string TrueText, string FalseText)
        {
            if (Value)
                return TrueText;
            else
                return FalseText;
        }

        // Byte -> Text
        public static string BytesToString64(byte[] Bytes, bool TrimTrailingEquals = false)
        {
            string Base64 = Convert.ToBase64String(Bytes);
            if (TrimTrailingEquals)
                return Base64.TrimEnd('=');
            else
                return Base64;
        }

        // Text -> Byte
        public static byte[] String64ToBytes(string Base64)
        {
            // Padding is restored before decoding, so output trimmed by BytesToString64 can be
            // read back; the length of trimmed input must not be 1 mod 4.
            int Remainder = Base64.Length % 4;
            if (Remainder > 0) Base64 += Repeat("=", 4 - Remainder);
            return Convert.FromBase64String(Base64);
        }

        // Text Unicode <-> Base64 text
        public static string StringToString64(string Text, bool TrimTrailingEquals = false)
        {
            // Text is encoded as UTF-8 before base64 and decoded the same way below.
            return BytesToString64(StringToBytes(Text), TrimTrailingEquals);
        }

        public static string String64ToString(string Text)
        {
            return BytesToString(String64ToBytes(Text));
        }

        // Bytes -> Text (Unicode)
        public static byte[] StringToBytes(string Text)
        {
            return Encoding.UTF8.GetBytes(Text);
        }

        public static string BytesToString(byte[] Bytes)
        {
            return Encoding.UTF8.GetString(Bytes);
        }

        // ----------------------------------------------------------------------
        // Convert strings to integer and currency
        // ----------------------------------------------------------------------
        public static Int64 ParseInteger(string Text)
        {
            Int64 Result = 0;

            if (Text.Trim() == string.Empty) return Result;

            StringBuilder Buffer = new StringBuilder();
            // All non-digit characters are dropped, so "1,234" gives 1234 and "1.5" gives 15.
            foreach (char Char in Text.Trim())
            {
                //cache the current char
                if (char.IsNumber(Char)) Buffer.Append(Char);
            }

            if (Buffer.Length == 0) Result = 0;
            else
            {
                // A very long digit run makes Convert.ToInt64 throw OverflowException.
                Result = Convert.ToInt64(Buffer.ToString());
                // Accounting-style "(123)" and a minus anywhere both give a negative value.
                if (Text.Contains("-") || Text.Contains("("))
                {
                    Result = -Result;
                }
            }

            return Result;
        }

        public static decimal ParseCurrency(string Text, int DecimalPlaces = 30, int MaxDigits = 0)
        {
            decimal Result = 0;
            int TotalDigits = 0;

            if (Text.Trim() == string.Empty) return Result;

            StringBuilder Buffer = new StringBuilder();
            int DecimalPointFoundAtPosition = 0;
            foreach (Char Char in Text.Trim())
            {
                if (char.IsNumber(Char))
                {
                    // Once MaxDigits digits have been read, all remaining characters are ignored,
                    // including those after a decimal point.
                    if (MaxDigits > 0 && TotalDigits == MaxDigits) break;
                    Buffer.Append(Char);
                    TotalDigits++;
                    // After a point, this counter equals 1 plus the number of fraction digits
                    // read. The break below therefore stops once DecimalPlaces fraction digits are
                    // taken, with no rounding. For example, "1.239" with 2 places gives 1.23.
                    if (DecimalPointFoundAtPosition > 0)
                    {
                        DecimalPointFoundAtPosition++;
                    }
                    if (DecimalPointFoundAtPosition > DecimalPlaces) break;
                }
                else if (Char == '.' && DecimalPointFoundAtPosition == 0)
                {
                    DecimalPointFoundAtPosition++;
                    Buffer.Append(Char);
                }
            }

            // Nothing but empty spaces in this text - just exit with an initialized Result to 0 
            if (Buffer.Length == 0 || Buffer.ToString() == ".")
            {
                Result = 0;
            }
            else
            {
                // Convert.ToDecimal is given the invariant culture, because the buffer always
                // uses '.' as the decimal separator.
                decimal Numerator = Convert.ToDecimal(Buffer.ToString(), CultureInfo.InvariantCulture);
                // Dividing by one with 28 decimal places removes trailing zeros
                decimal Denominator = 1.0000000000000000000000000000m;
                Result = Numerator / Denominator;
                // A '-' or '(' anywhere in the text makes the value negative, as in ParseInteger.
                if (Text.Contains("-") || Text.Contains("("))
                {
                    Result = 0 - Result;
                }
            }

            return Result;
        }

        #endregion



        // ----------------------------------------------------------------------
        // 
        // ParseTime - convert a string into a time or duration
        // 
        // ----------------------------------------------------------------------
        #region Convert to and from times

        public static TimeSpan ParseTime(string Text, TimeFormat Format, int UnitSize, TimeSpan MaxValue, bool RoundUpToUnits, bool PointIndicatesDays)
        {
            if (Text == null) Text = string.Empty;

            TimeSpan Result = TimeSpan.Zero;

            if (Text.Trim() == string.Empty) return Result;

            int Days = 0;

            int[] TimeComponents = new int[3];
            int CurrentIndex = 0;
            int FractionDigits = 0;

            // Default resolves to the application-wide entry format before parsing, because the
            // switch below has no case for Default.
            if (Format == TimeFormat.Default) Format = Standard.TimeEntryFormat;

            foreach (char Char in Text.Trim())
            {
                // Digits accumulate into the current component, and any other character except ':'
                // or '.' is skipped. Because of this, "1h 30" reads as 130.
                if (char.IsNumber(Char))
                {
                    TimeComponents[CurrentIndex] = TimeComponents[CurrentIndex] * 10 + Convert.ToInt32(Char.ToString());
                    if (CurrentIndex == 1) FractionDigits++;
                }
                else if (Char == ':' || Char == '.')
                {
                    // With PointIndicatesDays, the first '.' before any ':' closes off a day
                    // count, so "2.3:15" gives 2 days plus 3:15.
                    if (CurrentIndex == 0 && Char == '.' && PointIndicatesDays)
                    {
                        Days = TimeComponents[0];
                        TimeComponents[0] = 0;
                    }
                    else
                    {
                        // Only three components (hours, minutes, seconds) are kept; anything after
                        // a third separator is ignored.
                        if (CurrentIndex == 2) break;
                        CurrentIndex++;
                    }
                }
            }

            if (UnitSize == 0) UnitSize = Standard.TimeUnitSize;

            switch (Format)
            {
                case TimeFormat.HoursMinutes:
                    Result = new TimeSpan(TimeComponents[0], TimeComponents[1], 0);
                    break;
                case TimeFormat.HoursMinutesSeconds:
                    Result = new TimeSpan(TimeComponents[0], TimeComponents[1], TimeComponents[2]);
                    break;
                case TimeFormat.Units:
                    // A value that includes a colon (e.g. 12:33:23) is read as hours, minutes and seconds
                    if (CurrentIndex > 0 && Text.Contains(":"))
                    {
                        Result = new TimeSpan(TimeComponents[0], TimeComponents[1], TimeComponents[2]);
                    }
                    else
                    {
                        // Units are rebuilt as "whole.fraction" from the digit groups. For
                        // example, "1.5" with UnitSize 6 gives 1.5 × 6 = 9 minutes. Leading zeros
                        // in the fraction are restored from the number of fraction digits entered.
                        decimal Units = decimal.Parse(TimeComponents[0] + "." + TimeComponents[1].ToString().PadLeft(FractionDigits, '0'), CultureInfo.InvariantCulture);
                        // Fractional minutes are rounded to even, so 2.5 becomes 2 and 3.5 becomes
                        // 4.
                        Result = new TimeSpan(0, (int)Math.Round(Units * UnitSize, 0, MidpointRounding.ToEven), 0);
                    }
                    break;
                default:
                    throw new Exception("Invalid time format");
            }

            // Add in a number of days if the user wants the first point (.) to indicate a number of days
            if (Days > 0) Result = Result + new TimeSpan(Days, 0, 0, 0);

            // Check whether time is greater than maximum time permitted.
            if (MaxValue > TimeSpan.Zero && Result > MaxValue)
            {
                Result = MaxValue;
                if (Format == TimeFormat.HoursMinutesSeconds)
                {
                    Result = MaxValue;
                }
                else
                {
                    // When clamping, every format except HoursMinutesSeconds keeps only hours and
                    // minutes of the maximum, dropping its days and seconds.
                    Result = new TimeSpan(MaxValue.Hours, MaxValue.Minutes, 0);
                }
            }

            if (Format != TimeFormat.HoursMinutesSeconds)
            {
                // 1:07 with a unit value of 6 --> 1:12
                if (RoundUpToUnits && Result.TotalMinutes % UnitSize != 0)
                {
                    int NoUnits = (int)(Result.TotalMinutes / UnitSize) + 1;
                    // This rebuilds the time from minutes alone, so any seconds in the value are
                    // discarded.
                    Result = new TimeSpan(0, NoUnits * UnitSize, 0);
                }
            }

            // Include a negative sign
            if (Text.Contains("-") || Text.Contains("("))
            {
                Result = TimeSpan.Zero - Result;
            }

            return Result;
        }

        #endregion



        // --------------------------------------------------------------
        // Unicode Subscript and superscript characters
        // --------------------------------------------------------------
        #region Unicode super/sub

        // A anonymous class to hold a mapping between two characters
        private class CharMapping
        {
            private char _Char1, _Char2;
            public CharMapping(char Char1, char Char2)
            {
                this._Char1 = Char1;
                this._Char2 = Char2;
            }
            public char Char1
            {
                get { return _Char1; }
                set { _Char1 = value; }
            }
            public char Char2
            {
                get { return _Char2; }
                set { _Char2 = value; }
            }
        }

        private static CharMapping[] SuperscriptMappingsCharUnicode()
        {
            CharMapping[] Mappings = new CharMapping[58];
            Mappings[0] = new CharMapping('0', '⁰');
            Mappings[1] = new CharMapping('1', '¹');
            Mappings[2] = new CharMapping('2', '²');
            Mappings[3] = new CharMapping('3', '³');
            Mappings[4] = new CharMapping('4', '⁴');
            Mappings[5] = new CharMapping('5', '⁵');
            Mappings[6] = new CharMapping('6', '⁶');
            Mappings[7] = new CharMapping('7', '⁷');
            Mappings[8] = new CharMapping('8', '⁸');
            Mappings[9] = new CharMapping('9', '⁹');
            Mappings[10] = new CharMapping('a', 'ᵃ');
            Mappings[11] = new CharMapping('b', 'ᵇ');
            Mappings[12] = new CharMapping('c', 'ᶜ');
            Mappings[13] = new CharMapping('d', 'ᵈ');
            Mappings[14] = new CharMapping('e', 'ᵉ');
            Mappings[15] = new CharMapping('f', 'ᶠ');
            Mappings[16] = new CharMapping('g', 'ᵍ');
            Mappings[17] = new CharMapping('h', 'ʰ');
            Mappings[18] = new CharMapping('i', 'ⁱ');
            Mappings[19] = new CharMapping('j', 'ʲ');
            Mappings[20] = new CharMapping('k', 'ᵏ');
            Mappings[21] = new CharMapping('l', 'ˡ');
            Mappings[22] = new CharMapping('m', 'ᵐ');
            Mappings[23] = new CharMapping('n', 'ⁿ');
            Mappings[24] = new CharMapping('o', 'ᵒ');
            Mappings[25] = new CharMapping('p', 'ᵖ');
            Mappings[26] = new CharMapping('r', 'ʳ');
            Mappings[27] = new CharMapping('s', 'ˢ');
            Mappings[28] = new CharMapping('t', 'ᵗ');
            Mappings[29] = new CharMapping('u', 'ᵘ');
            Mappings[30] = new CharMapping('v', 'ᵛ');
            Mappings[31] = new CharMapping('w', 'ʷ');
            Mappings[32] = new CharMapping('x', 'ˣ');
            Mappings[33] = new CharMapping('y', 'ʸ');
            Mappings[34] = new CharMapping('A', 'ᴬ');
            Mappings[35] = new CharMapping('B', 'ᴮ');
            Mappings[36] = new CharMapping('D', 'ᴰ');
            Mappings[37] = new CharMapping('E', 'ᴱ');
            Mappings[38] = new CharMapping('G', 'ᴳ');
            Mappings[39] = new CharMapping('H', 'ᴴ');
            Mappings[40] = new CharMapping('I', 'ᴵ');
            Mappings[41] = new CharMapping('J', 'ᴶ');
            Mappings[42] = new CharMapping('K', 'ᴷ');
            Mappings[43] = new CharMapping('L', 'ᴸ');
            Mappings[44] = new CharMapping('M', 'ᴹ');
            Mappings[45] = new CharMapping('N', 'ᴺ');
            Mappings[46] = new CharMapping('O', 'ᴼ');
            Mappings[47] = new CharMapping('P', 'ᴾ');
            Mappings[48] = new CharMapping('R', 'ᴿ');
            Mappings[49] = new CharMapping('T', 'ᵀ');
            Mappings[50] = new CharMapping('U', 'ᵁ');
            Mappings[51] = new CharMapping('V', 'ⱽ');
            Mappings[52] = new CharMapping('W', 'ᵂ');
            Mappings[53] = new CharMapping('+', '⁺');
            Mappings[54] = new CharMapping('-', '⁻');
            Mappings[55] = new CharMapping('=', '⁼');
            Mappings[56] = new CharMapping('(', '⁽');
            Mappings[57] = new CharMapping(')', '⁾');
            return Mappings;
        }

        private static CharMapping[] SubscriptMappingsCharUnicode()
        {
            CharMapping[] Mappings = new CharMapping[32];
            Mappings[0] = new CharMapping('0', '₀');
            Mappings[1] = new CharMapping('1', '₁');
            Mappings[2] = new CharMapping('2', '₂');
            Mappings[3] = new CharMapping('3', '₃');
            Mappings[4] = new CharMapping('4', '₄');
            Mappings[5] = new CharMapping('5', '₅');
            Mappings[6] = new CharMapping('6', '₆');
            Mappings[7] = new CharMapping('7', '₇');
            Mappings[8] = new CharMapping('8', '₈');
            Mappings[9] = new CharMapping('9', '₉');
            Mappings[10] = new CharMapping('a', 'ₐ');
            Mappings[11] = new CharMapping('e', 'ₑ');
            Mappings[12] = new CharMapping('h', 'ₕ');
            Mappings[13] = new CharMapping('i', 'ᵢ');
            Mappings[14] = new CharMapping('j', 'ⱼ');
            Mappings[15] = new CharMapping('k', 'ₖ');
            Mappings[16] = new CharMapping('l', 'ₗ');
            Mappings[17] = new CharMapping('m', 'ₘ');
            Mappings[18] = new CharMapping('n', 'ₙ');
            Mappings[19] = new CharMapping('o', 'ₒ');
            Mappings[20] = new CharMapping('p', 'ₚ');
            Mappings[21] = new CharMapping('r', 'ᵣ');
            Mappings[22] = new CharMapping('s', 'ₛ');
            Mappings[23] = new CharMapping('t', 'ₜ');
            Mappings[24] = new CharMapping('u', 'ᵤ');
            Mappings[25] = new CharMapping('v', 'ᵥ');
            Mappings[26] = new CharMapping('x', 'ₓ');
            Mappings[27] = new CharMapping('+', '₊');
            Mappings[28] = new CharMapping('-', '₋');
            Mappings[29] = new CharMapping('=', '₌');
            Mappings[30] = new CharMapping('(', '₍');
            Mappings[31] = new CharMapping(')', '₎');
            return Mappings;
        }

        // This function will take a string and change characters to sub/super?
        public static string SuperscriptCharsToUnicode(string Superscript, bool ExceptionIfNoMapping = true)
        {
            // The lookup table is built lazily on first use and cached in a static field; this
            // lazy set-up has no locking.
            if (_SuperscriptCharUnicode == null)
            {
                _SuperscriptCharUnicode = new Dictionary<char, char>();
                foreach (CharMapping CharMap in SuperscriptMappingsCharUnicode())
                {
                    _SuperscriptCharUnicode.Add(CharMap.Char1, CharMap.Char2);
                }
            }

            StringBuilder Output = new StringBuilder();
            char OutputChar;

            foreach (char Char in Superscript)
            {
                // Characters with no superscript form either throw or, when ExceptionIfNoMapping
                // is false, pass through unchanged.
                if (_SuperscriptCharUnicode.TryGetValue(Char, out OutputChar))
                    Output.Append(OutputChar);
                else
                {
                    if (ExceptionIfNoMapping)
                        throw new Exception("Char '" + Char + "' cannot be converted to a Unicode superscript char");
                    else
                        Output.Append(Char);
                }
            }

            return Output.ToString();
        }

        private static Dictionary<char, char> _SuperscriptCharUnicode;

        // This function will take a string and change characters to sub/super?
        public static string SubscriptCharsToUnicode(string Subscript, bool ExceptionIfNoMapping = true)
        {
            // Built lazily on first use, like the superscript table.
            if (_SubscriptCharUnicode == null)
            {
                _SubscriptCharUnicode = new Dictionary<char, char>();
                foreach (CharMapping CharMap in SubscriptMappingsCharUnicode())
                {
                    _SubscriptCharUnicode.Add(CharMap.Char1, CharMap.Char2);
                }
            }

            StringBuilder Output = new StringBuilder();
            char OutputChar;

            foreach (char Char in Subscript)
            {
                if (_SubscriptCharUnicode.TryGetValue(Char, out OutputChar))
                    Output.Append(OutputChar);
                else
                {
                    if (ExceptionIfNoMapping)
                        throw new Exception("Char '" + Char + "' cannot be converted to a Unicode subscript char");
                    else
                        Output.Append(Char);
                }
            }

            return Output.ToString();
        }

        private static Dictionary<char, char> _SubscriptCharUnicode;

        #endregion



        // ----------------------------------------------------------------------
        // Convert an object to a text representation
        //   amounts: Format as currency, negative is always in brackets and 8,200.00 becomes 8,200 (if TrimTrailingZeros = True)
        //   transaction: No currency character and negative reported as (175.00)
        // ----------------------------------------------------------------------
        #region Format text for show and entry

        public static string FormatCurrency(decimal Value, int DecimalPlaces, NegativeFormat NegativeFormat = NegativeFormat.Standard, bool Punctuate = true, bool TrimTrailingZeros = false)
        {
            string Format;
            if (Punctuate)
            {
                Format = "N";
            }
            else
            {
                Format = "F";
            }
            // The absolute value is formatted so the sign can be applied in the chosen negative
            // style below. "N" adds group separators and "F" does not.
            string Result = Math.Abs(Value).ToString(Format + DecimalPlaces);

            // Strip out trailing 0s from right of decimal point
            // Example: 8,000.00 becomes 8,000
            if (Result.Contains(NumberFormatInfo.CurrentInfo.NumberDecimalSeparator))
            {
                if (TrimTrailingZeros)
                {
                    Result = Result.TrimEnd('0').TrimEnd(NumberFormatInfo.CurrentInfo.NumberDecimalSeparator.ToCharArray());
                }
            }

            if (Value < 0)
            {
                // Standard is replaced by the application-wide setting. If that setting is itself
                // Standard or another value, the switch throws.
                if (NegativeFormat == NegativeFormat.Standard) NegativeFormat = Standard.CurrencyNegativeFormat;

                switch (NegativeFormat)
                {
                    case NegativeFormat.Brackets:
                        Result = "(" + Result + ")";
                        break;
                    case NegativeFormat.MinusSign:
                        Result = "-" + Result;
                        break;
                    default:
                        throw new Exception("Invalid NegativeFormat");

                }
            }

            return Result;
        }

        private static string FormatTime(TimeSpan Value, TimeFormat Format, int UnitSize, int UnitDecimalPlaces, NegativeFormat NegativeFormat)
        {
            string Result;

            // Use brace format if the amount is negative...
            bool Negative = Value < TimeSpan.Zero;
            // The sign is removed here and added back below as brackets or a minus sign, so the
            // formatted digits are always non-negative.
            if (Negative) Value = new TimeSpan(Math.Abs(Value.Ticks));

            switch (Format)
            {
                case TimeFormat.HoursMinutes:
                    // TotalHours is truncated rather than using Hours, so durations of a day or
                    // more show total hours, for example 27:05 rather than 3:05.
                    Result = Math.Truncate(Value.TotalHours) + ":" + Value.Minutes.ToString("d2");
                    break;
                case TimeFormat.HoursMinutesSeconds:
                    Result = Math.Truncate(Value.TotalHours) + ":" + Value.Minutes.ToString("d2") + ":" + Value.Seconds.ToString("d2");
                    break;
                case TimeFormat.Units:
                    double Units;
                    // Units are minutes divided by UnitSize. For example, 90 minutes with UnitSize
                    // 6 gives 15 units, and with 2 decimal places this becomes "15.00".
                    Units = Value.TotalMinutes / UnitSize;
                    Result = Units.ToString("N" + UnitDecimalPlaces.ToString());
                    break;
                default:
                    throw new Exception("Invalid time format");
            }

            if (Negative)
            {
                if (NegativeFormat == NegativeFormat.Standard) NegativeFormat = Standard.TimeNegativeFormat;

                switch (NegativeFormat)
                {
                    case NegativeFormat.Brackets:
                        Result = "(" + Result + ")";
                        break;
                    case NegativeFormat.MinusSign:
                        Result = "-" + Result;
                        break;
                    default:
                        throw new Exception("Invalid NegativeFormat");
                }
            }

            return Result;
        }

        public static string FormatTimeEntry(TimeSpan Value, TimeFormat Format, int UnitSize, NegativeFormat NegativeFormat)
        {
            if (Format == TimeFormat.Default) Format = Standard.TimeEntryFormat;
            if (UnitSize == 0) UnitSize = Standard.TimeUnitSize;

            return FormatTime(Value, Format, UnitSize, 0, NegativeFormat);
        }

        public static string FormatTimeEntry(TimeSpan Value)
        {
            return FormatTimeEntry(Value, Standard.TimeEntryFormat, Standard.TimeUnitSize, Standard.TimeNegativeFormat);
        }

        public static string FormatTimeEntry(TimeSpan Value, TimeFormat Format, int UnitSize)
        {
            return FormatTimeEntry(Value, Format, UnitSize, Standard.TimeNegativeFormat);
        }

        public static string FormatTimeDisplay(TimeSpan Value, TimeFormat Format, int UnitSize, int UnitDecimalPlaces, NegativeFormat NegativeFormat)
        {
            if (Format == TimeFormat.Default) Format = Standard.TimeDisplayFormat;
            if (UnitSize == 0) UnitSize = Standard.TimeUnitSize;

            return FormatTime(Value, Format, UnitSize, UnitDecimalPlaces, NegativeFormat);
        }

        public static string FormatTimeDisplay(TimeSpan Value, TimeFormat Format, int UnitSize)
        {
            return FormatTimeDisplay(Value, Format, UnitSize, 2, Standard.TimeNegativeFormat);
        }

        public static string FormatTimeDisplay(TimeSpan Value, TimeFormat Format)
        {
            return FormatTimeDisplay(Value, Format, Standard.TimeUnitSize, 2, Standard.TimeNegativeFormat);
        }

        // Pass in default values for all parameters - applicable to the most common cases
        public static string FormatTimeDisplay(TimeSpan Value)
        {
            return FormatTimeDisplay(Value, Standard.TimeDisplayFormat, Standard.TimeUnitSize, 2, Standard.TimeNegativeFormat);
        }

        #endregion



        // ----------------------------------------------------------

        // Include a function to format text for output on a single line
        // This function will replace all carriage returns and line feeds with spaces, and limit the text to a maximum length

        // Truncate, shorten text...
        public static string Truncate(string Text, int MaxLength)
        {
            if (Text == null) return null;

            // Only the Environment.NewLine sequence is replaced; a lone "\n" or "\r" stays in the
            // text.
            Text = Text.Replace(Environment.NewLine, " ");

            if (Text.Length <= MaxLength)
                return Text;
            else
                return Left(Text, MaxLength) + "...";
        }

        // Format a string with appropriate uppercasing
        public static string ToTitleText(string Text)
        {
            return CultureInfo.CurrentCulture.TextInfo.ToTitleCase(Text);
        }

        // Create Initials for a string
        public static string Initials(string Text)
        {
            StringBuilder Result = new StringBuilder();
            foreach (char Char in Text)
            {
                // Only uppercase characters are kept, so "Tax Rate ID" gives "TRID" and an
                // all-lowercase text gives an empty string.
                if (char.IsUpper(Char)) Result.Append(Char);
            }
            return Result.ToString();
        }

        // Convert an list into a string
        public static string ListToString(IEnumerable<object> Items, string Delimter = ", ")
        {
            // A null list returns null, while an empty list returns an empty string.
            if (Items == null) return null;

            var Result = new System.Text.StringBuilder();
            foreach (var Item in Items)
            {
                if (Item != null)
                {
                    Result.Append(Item.ToString());
                }
                Result.Append(Delimter);
            }

            // trim the last delimiter ", " off the end
            if (Result.Length > 0)
            {
                // Remove the trailing delimiter. A null item still adds a delimiter, so [a, null,
                // b] gives "a, , b".
                Result.Length = Result.Length - Delimter.Length;
            }

            return Result.ToString();
        }

        // ----------------------------------------------------------

        // Search for a string using IgnoreCase and/or UseRegularExpession
        // A thin wrapper around the String.indexof method to use these options
        public static int Search(string Text, string SearchText, bool IgnoreCase, bool UseRegularExpressions)
        {
            if (IgnoreCase)
            {
                // A regular-expression pattern is not lowered, so escapes such as \D or \W keep
                // their meaning; RegexOptions.IgnoreCase is used instead.
                Text = Text.ToLower();
                if (!UseRegularExpressions) SearchText = SearchText.ToLower();
            }

            if (!UseRegularExpressions)
            {
                return Text.IndexOf(SearchText);
            }
            else
            {
                // SearchText is used as a regex pattern without escaping, so characters such as
                // '.' or '(' carry their regex meaning, and an invalid pattern throws
                // ArgumentException.
                Match MatchObj = Regex.Match(Text, SearchText, IgnoreCase ? RegexOptions.IgnoreCase : RegexOptions.None);
                if (MatchObj == null || !MatchObj.Success)
                    return -1;
                else
                    return MatchObj.Index;
            }
        }

        // Search for a word or phrase, using whitespace to distinguish start and end of a phrase
        // I.e a search for "as" would not match "gas" or "astute" (but does return a match in "was.")
        public static bool MatchWordOrPhrase(string Text, string Phrase)
        {
            int Start = 0;
            int i = 0;
            int TextLen = Text.Length;
            int SearchLen = Phrase.Length;
            while (i > -1)
            {
                i = Text.IndexOf(Phrase, Start);
                if (i > -1)
                {
                    // As we have a match (i > -1), then if either:
                    //   we are at the start of the text, OR the preceding char is a space, AND
                    //   we are at the end of the text, OR the following char is a space, 
                    if (i == 0 || NonAlpha(Text[i - 1]))
                        if (i + SearchLen == TextLen || NonAlpha(Text[i + SearchLen]))
                            return true;
                }
                // Searching resumes one character after the last match so overlapping occurrences
                // are also tried. When no match is found, i is -1, which sets Start to 0 and ends
                // the loop.
                Start = i + 1;
            }
            return false;
        }

        private static bool NonAlpha(char Char)
        {
            // Adding period (".") is *NOT* a good idea, since filenames have something.something...
            return " ,".Contains(Char.ToString());
        }

        // Dump bytes to debug console debugging output in the form of:
        //   AA BF 0F E4  04 05 00 91
        //   G H if w t y
        //   00 00 8E 01  FF 2A 7D 7C
        //   g f e d c b 2 1
        public static string ByteDumpLine(byte[] Bytes, ByteDumpNumberBase NumberBase, int NoColumns = 0)
        {
            // Determine how many columns to use in the text
            if (NoColumns <= 0)
            {
                switch (NumberBase)
                {
                    case ByteDumpNumberBase.Decimal: NoColumns = 10; break;
                    case ByteDumpNumberBase.Hex: NoColumns = 16; break;
                    default: throw new Exception("Unknown NumberBase");
                }
            }

            var Line = new StringBuilder();
            int i;

            // dump the raw bytes as 2 digit hex
            for (i = 0; i < NoColumns; i++)
            {
                switch (NumberBase)
                {
                    case ByteDumpNumberBase.Decimal:
                        if (i < Bytes.Length)
                        {
                            // Decimal values are zero-padded to three digits (7 becomes "007"), so
                            // each cell is four characters wide, matching the four blank spaces
                            // used for missing bytes.
                            Line.Append(StrTools.RightJustify(Bytes[i].ToString(), 3, '0') + " ");
                        }
                        else
                        {
                            Line.Append("    ");
                        }
                        break;

                    case ByteDumpNumberBase.Hex:
                        if (i < Bytes.Length)
                        {
                            Line.Append(StrTools.RightJustify(Bytes[i].ToString("X2"), 2, '0') + " ");
                        }
                        else
                        {
                            Line.Append("   ");
                        }
                        break;
                }
            }

            // dump the ascii char representation of the bytes (if online text)
            for (int X = 0; X < NoColumns; X++)
            {
                if (X < Bytes.Length)
                {
                    // Bytes outside the printable ASCII range 32..126 are shown as '.' so control
                    // characters cannot disturb the dump line.
                    if (Bytes[X] < 32 || Bytes[X] > 126)
                    {
                        Line.Append(".");
                    }
                    else
                    {
                        Line.Append((char)Bytes[X]);
                    }
                }
                else
                {
                    Line.Append(" ");
                }
            }

            return Line.ToString();
        }

        // ----------------------------------------------------------

        // Convert hex Text to its original text... e.g. "414243" to "ABC"
        public static Byte[] HexToBytes(string HexString)
        {
            // Every byte needs exactly two hex digits; Byte.Parse throws on any pair that is not
            // valid hex.
            if (HexString.Length % 2 != 0) throw new ArgumentException("Hex string length must be a multiple of 2");

            List<Byte> Output = new List<Byte>();
            for (int i = 0; i < HexString.Length; i = i + 2)
                Output.Add(Byte.Parse(HexString.Substring(i, 2), System.Globalization.NumberStyles.HexNumber));
            return Output.ToArray();
        }

        public static string BytesToHex(IList<Byte> Bytes)
        {
            StringBuilder Result = new StringBuilder();

            foreach (var Item in Bytes)
                Result.Append(Item.ToString("X2"));
            return Result.ToString();
        }

        // ----------------------------------------------------------

        // Generate random ASCII text (within the basic ASCII plane) of a random size (within the parameters passed in)
        // This method can be used for conditional tests on an application
        public static string RandomText(int MaxLength, int MinLength = 0, Random ExistingRandom = null)
        {
            // Only MaxLength 0 gives an empty string; otherwise the length is always at least
            // MinLength + 1.
            if (MaxLength == 0) return string.Empty;
            Random Rd;
            if (ExistingRandom == null)
            {
                Rd = new Random();
            }
            else
            {
                Rd = ExistingRandom;
            }

            // The result length is MinLength + 1 to MaxLength (inclusive). For MaxLength 10 and
            // MinLength 2, Next(8) yields 0..7, giving a length of 3..10.
            MaxLength = MaxLength - MinLength;
            int Length = Rd.Next(MaxLength) + MinLength + 1;

            if (Length == 0)
                return string.Empty;
            byte[] RandomBytes = new byte[Length];
            Rd.NextBytes(RandomBytes);
            // Base64 of n bytes is always at least n characters long, so taking the left Length
            // characters always gives exactly Length characters drawn from the base64 alphabet.
            return Left(Convert.ToBase64String(RandomBytes), Length);
        }

        // ----------------------------------------------------------

        // Convert backslash escaped chars into their actual counterparts
        //   \\ -> \
        //   \n -> #10
        //   \r -> #13
        //   \t -> #9
        //   So the character '\' can be represented as "\\"
        //   And "\n" would be LF (common - new line in Unix, Mac and Linux systems = Chr(10))
        //   And "\r" would be CR (Windows - CRLF = #13#10 = #10#13)
        //   And "\t" would be tab (#9)
        // Note - this function does not process chr(n) or #n or #hx
        public static string ReplaceEscapedCharsWithLiterals(string InputText, bool LeaveInNonSpecialSlashes = false)
        {
            if (InputText == null) return null;

            int Pos = 0;
            int NoSlashes = 0;
            var OutputText = new StringBuilder();
            while (Pos < InputText.Length)
            {
                if (InputText[Pos] == '\\')
                {
                    NoSlashes++;
                    // A pair of backslashes produces one literal backslash, and the count resets
                    // so that "\\\" is read as "\\" followed by a lone "\".
                    if (NoSlashes == 2)
                    {
                        OutputText.Append("\\");

                        // Do we need to add the second slash in? 
                        if (LeaveInNonSpecialSlashes)
                            OutputText.Append("\\");

                        // Reset the number of consequtive slashes - I.e. "\\\" is the same as "\\" + "\"
                        NoSlashes = 0;
                    }
                }
                else
                {
                    // if we are past the slash, then we need to output nothing
                    // When we are at the char immediately following the slash, 
                    //   we need to convert using newlines, tabs etc to their real chars
                    if (NoSlashes % 2 == 1)
                    {
                        switch (InputText[Pos])
                        {
                            case 'n':
                                OutputText.Append("\n");
                                break;
                            case 'r':
                                OutputText.Append("\r");
                                break;
                            case 't':
                                OutputText.Append("\t");
                                break;
                            case 'e':
                                OutputText.Append((char)27); // ESC charatcter
                                break;
                            case 'f':
                                OutputText.Append((char)12); // form feed
                                break;
                            case 'x':
                                // handle ascii escaped chars \x41\x64\x6d\x3a\x69
                                // "Admin"
                                if (Pos + 2 < InputText.Length)
                                {
                                    string Hex = InputText[Pos + 1].ToString() + InputText[Pos + 2].ToString();
                                    // Int32.Parse throws FormatException if the two characters
                                    // after "\x" are not hex digits.
                                    int AsciiValue = Int32.Parse(Hex, System.Globalization.NumberStyles.HexNumber);
                                    OutputText.Append((char)AsciiValue);
                                    // Skip the two hex digits; the Pos++ at the end of the loop
                                    // then steps past the second one.
                                    Pos = Pos + 2;
                                }
                                break;
                            default:
                                if (LeaveInNonSpecialSlashes) OutputText.Append("\\");
                                OutputText.Append(InputText[Pos]);
                                break;
                        }
                    }
                    else
                    {
                        OutputText.Append(InputText[Pos]);
                    }
                    // Any non-backslash character ends a run of backslashes.
                    NoSlashes = 0;
                }
                Pos++;
            }

            return OutputText.ToString();
        }

        // ----------------------------------------------------------

        // Convert name/variable pairs into their values, passed in as a dictionary of name->value pairs
        //   Prefix + Name + Suffix -> Dictionary value
        //   ${AccNo} -> Value of variable AccNo
        public static string SubstituteVariables(string InputText, IDictionary<string, string> Variables, string Prefix = "${", string Suffix = "}", bool LeaveInNonSpecialSlashes = false)
        {
            if (InputText == null) return null;

            var OutputText = new StringBuilder();

            int Pos = -1;
            int NoSlashes = 0;

            // Pos starts at -1 and is incremented first, so the body can jump Pos forward past a
            // matched variable and still continue correctly.
            while (Pos < InputText.Length - 1)
            {
                Pos++;

                // A single backslash makes the next character literal, so an escaped prefix such
                // as "\${X}" is copied out unsubstituted.
                if (NoSlashes == 1)
                {
                    OutputText.Append(InputText[Pos]);
                    NoSlashes = 0;
                }
                else if (InputText[Pos] == '\\')
                {
                    // preserve the slashes so the ReplaceEscapedCharsWithLiterals function
                    // can replace with the upropriate value
                    if (LeaveInNonSpecialSlashes)
                        OutputText.Append(InputText[Pos]);

                    NoSlashes++;
                }
                else
                {
                    // Have we got a match?
                    bool Changed = false;
                    // At least one character beyond the prefix must exist before a name can be
                    // matched, which also keeps the Substring below within range.
                    if (Pos + Prefix.Length + 1 < InputText.Length)
                    {
                        if (InputText.Substring(Pos, Prefix.Length) == Prefix)
                        {
                            foreach (var Variable in Variables)
                            {
                                // Bounds check so that reading the key and suffix after the prefix
                                // cannot run past the end of the input.
                                if (Pos + Prefix.Length - 1 + Variable.Key.Length + Suffix.Length < InputText.Length)
                                {
                                    if (InputText.Substring(Pos + Prefix.Length, Variable.Key.Length + Suffix.Length).ToLower() == (Variable.Key + Suffix).ToLower())
                                    {
                                        OutputText.Append(Variable.Value);
                                        Changed = true;
                                        // Advance to the last character of "${Key}" so the loop's
                                        // Pos++ lands on the character after the suffix. For
                                        // Prefix "${", key "AccNo" and suffix "}", Pos moves
                                        // forward by 2 + 5 + 1 - 1 = 7.
                                        Pos = Pos + Prefix.Length + Variable.Key.Length + Suffix.Length - 1;
                                        break;
                                    }
                                }
                            }
                        }
                    }

                    if (!Changed)
                        OutputText.Append(InputText[Pos]);
                }
            }

            return OutputText.ToString();
        }
    }
}
