using System;
using System.IO;
using System.Collections.Generic;
using System.Linq;


namespace TORTALIX.General {
  /// <summary>
  /// This static class is used to read/write various items from a binary stream
  /// </summary>
  public static class ArchiveFormatter {

    /// <summary>
    /// Helper function to raise an unexpected end exception
    /// </summary>
    private static void UnexpectedEnd() {
      // Every read helper below throws this plain Exception when the stream runs out mid record,
      // so a truncated record is never returned as if it were complete.
      throw new Exception("Unexpected end of archive");
    } //UnexpectedEnd

    #region - Section -

    /// <summary>
    /// Helper to read a binary zero terminated section from a binary stream
    /// </summary>
    /// <param name="Archive">This is an open binary stream</param>
    /// <param name="PassThrough">This is an optional stream that mirrors the reads from the archive, it can be used to "passthrough" the data that has been read out archive</param>
    /// <returns>Returns byte array, the zero terminator is not included</returns>
    /// <example>
    /// The following codesnip will read a section from "myStream", and copy any bytes read to optional steam "myPassThrough".  This example is for demonstration only, the read and passthrough could be done in 1 read
    /// <code>byte[] mySection = ArchiveFormatter.ReadSection(myStream, myPassThrough);
    ///
    /// myPassThrough.Write(mySection, 0, mySection.Length);
    /// myPassThrough.WriteByte(0);</code>
    /// </example>
    public static byte[] ReadSection(Stream Archive, Stream PassThrough = null) {
      // Bytes are collected until a zero byte, so a section can never contain a zero byte itself.
      List<byte> ret = new List<byte>();
      int nextByte = -1;

      while (nextByte != 0) {
        // ReadByte returns -1 at end of stream, which is why the test is for less than zero rather
        // than zero.
        nextByte = Archive.ReadByte();
        if (nextByte < 0) { UnexpectedEnd(); }

        // The zero terminator ends the loop but is not added, so a section of just a zero byte
        // returns an empty array.
        if (nextByte > 0) { ret.Add((byte)nextByte); }
        // The terminator is copied to PassThrough as well, so the mirror holds a complete,
        // re-readable section, e.g. "a=1" then 0 is four bytes in both streams.
        if (PassThrough != null) { PassThrough.WriteByte((byte)nextByte); }
      } //while

      return ret.ToArray();
    } //ReadSection

    /// <summary>
    /// Helper to read a binary zero terminated string from a binary stream
    /// </summary>
    /// <param name="Archive">This is an open binary stream</param>
    /// <param name="PassThrough">This is an optional stream that mirrors the reads from the archive, it can be used to "passthrough" the data that has been read out archive</param>
    /// <returns>Returns string</returns>
    public static string ReadSectionString(Stream Archive, Stream PassThrough = null) {
      // The byte to text conversion is left to StrTools, and the same converter must be used by
      // WriteSectionString for values to round trip.
      return StrTools.BytesToString(ReadSection(Archive, PassThrough));
    } //ReadSectionString

    /// <summary>
    /// Helper to write a string to a binary stream, the string is zero terminated
    /// </summary>    
    /// <param name="Archive">This is an open binary stream</param>
    /// <param name="Text">This is the string to write out, it can be null an empty string will be written out</param> 
    public static void WriteSectionString(Stream Archive, string Text) {

      // Any zero byte produced by the conversion would end the section early on reading, splitting
      // the text in two.
      byte[] bytes = StrTools.StringToBytes(Text);
      Archive.Write(bytes, 0, bytes.Length);

      // The terminator is written after the text, so an empty or null text still produces a one
      // byte section.
      Archive.WriteByte(0);

    } //WriteSectionString

    #endregion

    #region - Variables -

    /// <summary>
    /// Helper to read a pair of strings from a binary stream, the pair are separated by an "="
    /// </summary>
    /// <param name="Archive">This is an open binary stream</param>
    /// <param name="Name">This is set to the first string part of the pair</param>
    /// <param name="Value">This is set to the second part of the pair</param>
    public static void ReadVariable(Stream Archive, out string Name, out string Value, Stream PassThrough = null) {

      string s = ReadSectionString(Archive, PassThrough);

      // Only the first "=" splits the pair, so "a=b=c" gives Name "a" and Value "b=c", and a name
      // can never contain "=".
      int i = s.IndexOf('=');
      // A section with no "=" becomes a name with an empty value; this is how the bare list
      // terminator is read.
      if (i < 0) {
        Name = s;
        Value = string.Empty;
        return;
      } //if

      // For "a=" the Value is empty, the same result as a section with no "=" at all.
      Name = s.Substring(0, i);
      Value = s.Substring(i + 1, s.Length - i - 1);

    }//ReadVariable

    /// <summary>
    /// Helper to write a string pair to a binary stream, the pair are separated by an "="
    /// </summary>
    /// <param name="Archive">This is an open binary stream</param>
    /// <param name="Name">This is the first part of the pair</param>
    /// <param name="Value">This is the secod part of the pair</param>
    public static void WriteVariable(Stream Archive, string Name, string Value) {

      // A null value is written as "Name=", and reads back as an empty string, not null.
      if (Value == null) { Value = string.Empty; }
      // A null Name concatenates as empty, giving "=Value", which reads back with an empty name.
      WriteSectionString(Archive, Name + "=" + Value);

    } //WriteVariable

    /// <summary>
    /// Helper to read from 0 upto some limit of strings pairs (seperated by an "=") from a binary stream, the whole list is terminated by a special string that is not returned.  
    /// </summary>
    /// <param name="Archive">This is the open binary stream</param>
    /// <param name="Terminator">This optional parameter allows you to set a specific termining string, the default is *end*</param>
    /// <returns>Returns a list of key/value pairs read</returns>
    /// <example>
    /// The following codesnip will read a variable list from "myStream", and copy any bytes read to optional steam "myPassThrough".  This example is for demonstration only, the read and passthrough could be done in 1 read
    /// <code>List'LKeyValuePair'LString,String'GG MyVariables = ArchiveFormatter.ReadVariableList(myStream, myPassThrough);
    ///
    /// ArchiveFormatter.WriteVariableList(myPassThrough, MyVariables, '*end*');</code>
    /// </example>
    public static List<KeyValuePair<string, string>> ReadVariableList(Stream Archive, string Terminator = "*end*", Stream PassThrough = null) {

      string Name;
      string Value;
      List<KeyValuePair<string, string>> ret = new List<KeyValuePair<string, string>>();

      while (true) {
        ReadVariable(Archive, out Name, out Value, PassThrough);
        // The name and the terminator are both lowered before comparing, so the terminator
        // matches regardless of case.
        if (Terminator != null && Name.ToLower() == Terminator.ToLower()) { return ret; }
        // Pairs are kept in order and duplicates are kept, so callers decide how repeated names
        // are merged.
        ret.Add(new KeyValuePair<string, string>(Name, Value));
      } //while

    } //ReadVariableList

    /// <summary>
    /// Helper to write a list of key/value pairs to a binary stream, the list is terminated by a string, the value are separated by an "="
    /// </summary>
    /// <param name="Archive">This is the binary stream to write too</param>
    /// <param name="Variables">This is the list of variables to write</param>
    /// <param name="Terminator">This is the list terminator, it must be supplied</param>
    public static void WriteVariableList(Stream Archive, List<KeyValuePair<string, string>> Variables, string Terminator = "*end*") {

      // An empty terminator would be written as a single zero byte, the same bytes as an empty
      // variable.
      if (string.IsNullOrEmpty(Terminator)) { throw new Exception("You must specify a Terminator"); }

      // A null list writes only the terminator, which reads back as an empty list.
      if (Variables != null) {
        foreach (KeyValuePair<string, string> pair in Variables) {
          WriteVariable(Archive, pair.Key, pair.Value);
        } //Next pair
      } //if

      // WriteVariable always adds "=", but the terminator is written bare so ReadVariable returns
      // it as a name with no value.
      WriteSectionString(Archive, Terminator);

    } //WriteVariableList

    #endregion

  } //ArchiveFormatter

} //TORTALIX.General
