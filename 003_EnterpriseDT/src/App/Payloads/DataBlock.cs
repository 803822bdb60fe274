using System;

namespace App.Payloads
{
	internal class DataBlock
{
	internal DataBlock(byte[] data, UInt32 key)
	{
		// Keeps the caller's array itself, not a copy; null is accepted.
		Data = data;
		Key = key;
	}
	internal readonly byte[] Data;
	internal readonly UInt32 Key;
}
}
