/*
 * Holds a calendar date as year, month, day and a pointer-sized Ticks field.
 */
using System;
using System.Windows.Forms;

namespace Core
{
	internal struct DateValue
	{
		public int Year;
		public int Month;
		public int Day;
		public IntPtr Ticks;
	}
}
