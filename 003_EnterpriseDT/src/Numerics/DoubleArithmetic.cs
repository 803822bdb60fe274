/*
 * Wraps double arithmetic on Measurement values: each operation reads its operands' Value,
 * computes with plain double math and returns a new result built through FromDouble. Conversions
 * to long round, floor or truncate. NegativeExpScaledToUInt64 is the one member that reads the
 * shared ScaleFactor field, so that field must hold the intended scale before the call.
 */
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
			return FromDouble(value);
		}

		internal long RoundToLong(Measurements.Measurement value)
		{
			// Chooses a rounding path without branching. When value minus one truncates to a
			// negative number (value at or below zero), the sign mask selects the negative path;
			// otherwise it selects the positive one.
			long truncatedLessOne = (long)(value.Value - 1.0);
			long truncated = (long)value.Value;
			// Adding and then subtracting one large constant makes the double addition discard the
			// fraction by rounding to nearest. For example, 2.7 gives 3, and -2.7 on the negative
			// path gives -3.
			long positiveRounded = (long)(value.Value + 4.503599627370496E+15) - 4503599627370496L;
			long negativeRounded = (long)(value.Value - 4.503599627370496E+15) + 4503599627370496L;
			long mask = truncatedLessOne >> 63;
			negativeRounded &= mask;
			positiveRounded &= ~mask;
			// All ones only while truncated >> 52 is 0 or -1, which keeps the rounded result. At
			// larger magnitudes the value is already whole, so truncated is returned.
			mask = -(long)(unchecked((uint)(truncated >> 52) + 1u & 4095u) - 2u >> 31);
			positiveRounded &= mask;
			negativeRounded &= mask;
			truncated &= ~mask;
			return truncated | negativeRounded | positiveRounded;
		}

		internal long FloorToLong(Measurements.Measurement value)
		{
			long truncated = (long)value.Value;
			// Truncation moves toward zero, so non-integral negatives need one subtracted: -2.5
			// truncates to -2, which lies above the value, so the result is -3.
			return truncated - ((value.Value < truncated) ? 1 : 0);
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
			double x = value.Value;
			// Horner evaluation of a degree-12 polynomial in x with alternating signs, starting
			// from the highest coefficient. The sum is then scaled by factor and ScaleFactor
			// before the unsigned cast.
			double sum = 2.0737723660090831E-09;
			sum = 2.5299506379442069E-08 - sum * x;
			sum = 2.7560735616047778E-07 - sum * x;
			sum = 2.7555863502191225E-06 - sum * x;
			sum = 2.4801566833585381E-05 - sum * x;
			sum = 0.00019841273927731192 - sum * x;
			sum = 0.0013888888940631871 - sum * x;
			sum = 0.0083333333278008351 - sum * x;
			sum = 0.041666666666110488 - sum * x;
			sum = 0.16666666666698401 - sum * x;
			sum = 0.50000000000001921 - sum * x;
			sum = 0.99999999999999489 - sum * x;
			sum = 1.0 - sum * x;
			sum *= factor.Value;
			return (ulong)(sum * ScaleFactor.Value);
		}
	}
}
