/*
 * Splits text on whitespace and keeps only the pieces that are not empty or whitespace.
 */
using System;
using System.Collections;

namespace TextUtilities {
    /// <summary>文字列を空白で分割する</summary>

    internal class WordSplitter {
        /// <summary>文字列を空白で分割し、空の要素を除いて返す</summary>
        /// <returns>文字列の配列(空文字を除く)</returns>

        public static string[] SplitWords( string text ) {
            // Split() with no arguments breaks at every whitespace character, so "a  b" gives "a",
            // "" and "b".
            System.Collections.ArrayList words = new ArrayList(text.Split()); // 空白で分割

            for( int index = words.Count - 1; index >= 0; index-- ) { // すべての要素を処理できるように、後ろから比較する
                if( ((string)words[index]).Trim().Length == 0 ) words.RemoveAt(index);
            }

            return (string[])words.ToArray(typeof(string));
        }
    }
}
