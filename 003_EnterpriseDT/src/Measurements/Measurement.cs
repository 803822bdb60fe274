/*
 * Wraps a single double in a mutable struct, copied on each assignment.
 */
namespace Measurements
{
	internal struct Measurement
	{
		internal double Value;

		internal Measurement(double value)
		{
			this.Value = value;
		}
	}
}
