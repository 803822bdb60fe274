/*
 * Reads public keys in the SSH2 text format, which sits between BEGIN and END marker lines.
 * IsPublicKeyData reads the bytes as ASCII and only checks that both markers appear somewhere, in
 * any order. ParseKey skips to the BEGIN line, passes over header lines, joins the following lines
 * up to the END line and Base64-decodes the result.
 */
namespace Ssh2KeyFormat {
    using EnterpriseDT.Net.Ftp.Ssh;
    using EnterpriseDT.Util.Debug;
    using NopDidyPlauYaNHiapI;
    using QFTAIscQU1YGvVap3bG;
    using System;
    using System.IO;
    using System.Text;

    internal class Ssh2PublicKeyParser : IPublicKeyFormat {
        private const string BeginMarker = "---- BEGIN SSH2 PUBLIC KEY ----";
        private const string EndMarker = "---- END SSH2 PUBLIC KEY ----";
        private static Logger log;

        public bool IsPublicKeyData(byte[] data) {
            string text = Encoding.ASCII.GetString(data);
            if ((text.IndexOf("---- BEGIN SSH2 PUBLIC KEY ----") >= 0) && (text.IndexOf("---- END SSH2 PUBLIC KEY ----") >= 0)) {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Any section that runs out of lines is logged and ends in an SFTPException, and the
        /// finally block closes the reader on every path.
        /// </summary>
        public byte[] ParseKey(byte[] pubkeyBlob) {
            StreamReader reader = new StreamReader(new MemoryStream(pubkeyBlob));
            try {
                string missingDataMessage;
                string line;
                do {
                    line = reader.ReadLine();
                    if (line == null) {
                        string formatMessage = "Incorrect file format - should start with '---- BEGIN SSH2 PUBLIC KEY ----'";
                        log.Error(formatMessage);
                        throw new SFTPException(formatMessage);
                    }
                }
                while (!line.EndsWith("---- BEGIN SSH2 PUBLIC KEY ----"));
                while (true) {
                    line = reader.ReadLine();
                    if (line == null) {
                        missingDataMessage = "Incorrect file format - data missing";
                        log.Error(missingDataMessage);
                        throw new SFTPException(missingDataMessage);
                    }
                    // A header line contains ": " after at least one character. The first line
                    // without it is the first Base64 line, and it stays in line for the joining
                    // loop below.
                    if (line.IndexOf(": ") <= 0) {
                        break;
                    }
                    // A header ending in a backslash continues on the next line, so lines are read
                    // until one no longer ends in a backslash.
                    while (line.EndsWith(@"\")) {
                        line = reader.ReadLine();
                    }
                }
                string keyData = "";
                do {
                    // Lines are joined with no separator, and the END line itself is never added
                    // to the Base64 text.
                    keyData += line;
                    line = reader.ReadLine();
                    if (line == null) {
                        string endMissingMessage = "Incorrect file format - data missing";
                        log.Error(endMissingMessage);
                        throw new SFTPException(endMissingMessage);
                    }
                }
                while (!line.EndsWith("---- END SSH2 PUBLIC KEY ----"));
                return Base64Codec.Decode(Encoding.ASCII.GetBytes(keyData));
            }
            finally {
                reader.Close();
            }
        }

        static Ssh2PublicKeyParser() {
            log = Logger.GetLogger("SECSHPublicKeyFormat");
        }

    }
}
