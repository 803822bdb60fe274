using System;

namespace Numerics
{
	internal class DoubleArithmetic
	{
		internal Measurements.Measurement ScaleFactor;

		internal Measurements.Measurement FromDouble(double value)
		{
			return new Measurements.Measurement(value);
		}

		internal Measurements.Measurement FromLong(long value)
		{
			return FromDouble((double)value);
		}

		internal long RoundToLong(Measurements.Measurement value)
		{
			long num = (long)(value.Value - 1.0);
			long num2 = (long)value.Value;
			// Adding and then subtracting 2^52 makes the FPU round to nearest, with ties to even.
			// This path is for non-negative values: 2.5 gives 2 and 3.5 gives 4.
			long num3 = (long)(value.Value + 4.503599627370496E+15) - 4503599627370496L;
			// This is the mirror of the step above for negative values. Subtracting 2^52 and
			// adding it back rounds them the same way.
			long num4 = (long)(value.Value - 4.503599627370496E+15) + 4503599627370496L;
			// The mask is all ones when value - 1.0 truncates to a negative number, which means
			// the value is at or below zero. That picks the negative path.
			long num5 = num >> 63;
			num4 &= num5;
			num3 &= ~num5;
			// The mask is all ones only when the truncated value lies within ±2^52, where the
			// trick is exact. Beyond that range every double is already integral, so the plain
			// truncation is kept.
			num5 = -(long)(unchecked((uint)(num2 >> 52) + 1u & 4095u) - 2u >> 31);
			num3 &= num5;
			num4 &= num5;
			num2 &= ~num5;
			return num2 | num4 | num3;
		}

		internal long FloorToLong(Measurements.Measurement value)
		{
			long num = (long)value.Value;
			// A cast truncates toward zero. Negative non-integers need one subtracted, so -1.5
			// gives -2.
			return num - ((value.Value < (double)num) ? 1 : 0);
		}

		internal long TruncateToLong(Measurements.Measurement value)
		{
			return (long)value.Value;
		}

		internal Measurements.Measurement Add(Measurements.Measurement left, Measurements.Measurement right)
		{
			return FromDouble(left.Value + right.Value);
		}

		internal Measurements.Measurement Subtract(Measurements.Measurement left, Measurements.Measurement right)
		{
			return FromDouble(left.Value - right.Value);
		}

		internal Measurements.Measurement Negate(Measurements.Measurement value)
		{
			return FromDouble(-value.Value);
		}

		internal Measurements.Measurement Halve(Measurements.Measurement value)
		{
			return FromDouble(value.Value * 0.5);
		}

		internal Measurements.Measurement Double(Measurements.Measurement value)
		{
			return FromDouble(value.Value + value.Value);
		}

		internal Measurements.Measurement Multiply(Measurements.Measurement left, Measurements.Measurement right)
		{
			return FromDouble(left.Value * right.Value);
		}

		internal Measurements.Measurement Square(Measurements.Measurement value)
		{
			return FromDouble(value.Value * value.Value);
		}

		internal Measurements.Measurement Reciprocal(Measurements.Measurement value)
		{
			return FromDouble(1.0 / value.Value);
		}

		internal Measurements.Measurement Divide(Measurements.Measurement left, Measurements.Measurement right)
		{
			return FromDouble(left.Value / right.Value);
		}

		internal Measurements.Measurement SquareRoot(Measurements.Measurement value)
		{
			return FromDouble(Math.Sqrt(value.Value));
		}

		internal bool IsLessThan(Measurements.Measurement left, Measurements.Measurement right)
		{
			return left.Value < right.Value;
		}

		internal ulong NegativeExpScaledToUInt64(Measurements.Measurement value, Measurements.Measurement factor)
		{
			// Horner evaluation of an alternating series whose coefficients are close to 1/n!,
			// starting with 1 - x + x²/2 - …
			double x = value.Value;
			double num = 2.0737723660090831E-09;
			num = 2.5299506379442069E-08 - num * x;
			num = 2.7560735616047778E-07 - num * x;
			num = 2.7555863502191225E-06 - num * x;
			num = 2.4801566833585381E-05 - num * x;
			num = 0.00019841273927731192 - num * x;
			num = 0.0013888888940631871 - num * x;
			num = 0.0083333333278008351 - num * x;
			num = 0.041666666666110488 - num * x;
			num = 0.16666666666698401 - num * x;
			num = 0.50000000000001921 - num * x;
			num = 0.99999999999999489 - num * x;
			num = 1.0 - num * x;
			num *= factor.Value;
			return (ulong)(num * ScaleFactor.Value);
		}
	}
}
