// Missing core of 003, written from its caller (ShellHost/CommandLineHost.cs): a getopt-style
// parser of single-letter options. A letter followed by ':' in the option string takes an
// argument, either attached ("-psecret") or as the next argument ("-p secret").
using System;
using System.Text;

namespace EnterpriseDT.Util
{
    public class GetOpt
    {
        private readonly string progName;
        private readonly string[] args;
        private readonly string optString;
        private int optIndex;
        private int charIndex = 1;
        private string optArg;
        private readonly StringBuilder errors = new StringBuilder();

        public GetOpt(string progName, string[] args, int optIndex, string optString)
        {
            this.progName = progName;
            this.args = args;
            this.optIndex = optIndex;
            this.optString = optString;
        }

        /// <summary>The argument of the last option returned, or null.</summary>
        public string OptArg { get { return optArg; } }

        /// <summary>The index of the next argument to be read.</summary>
        public int OptIndex { get { return optIndex; } }

        /// <summary>The messages for unknown options and missing arguments, in order.</summary>
        public string ErrorMessages { get { return errors.ToString(); } }

        /// <summary>
        /// Returns the next option letter, '?' for an unknown option or a missing argument, or -1
        /// when no options are left (at the first argument that is not an option, or after "--").
        /// </summary>
        public int Getopt()
        {
            optArg = null;
            if (optIndex >= args.Length)
                return -1;
            string arg = args[optIndex];
            if (charIndex == 1)
            {
                if (arg == null || arg.Length < 2 || arg[0] != '-')
                    return -1;
                if (arg == "--")
                {
                    optIndex++;
                    return -1;
                }
            }
            char c = arg[charIndex++];
            int pos = c == ':' ? -1 : optString.IndexOf(c);
            bool lastInArg = charIndex >= arg.Length;
            if (pos < 0)
            {
                errors.Append(progName).Append(": unknown option -").Append(c).Append(". ");
                if (lastInArg) NextArg();
                return '?';
            }
            bool takesArg = pos + 1 < optString.Length && optString[pos + 1] == ':';
            if (!takesArg)
            {
                if (lastInArg) NextArg();
                return c;
            }
            if (!lastInArg)
            {
                optArg = arg.Substring(charIndex);
                NextArg();
                return c;
            }
            NextArg();
            if (optIndex >= args.Length)
            {
                errors.Append(progName).Append(": option -").Append(c).Append(" requires an argument. ");
                return '?';
            }
            optArg = args[optIndex++];
            return c;
        }

        private void NextArg()
        {
            optIndex++;
            charIndex = 1;
        }
    }
}
