/*
 * Keeps process-wide formatting defaults in static fields and maps a runtime type or value to a
 * formatting category. Every caller in the process shares the same settings, so a change made
 * through one setter is seen everywhere. The format setters throw on Standard and the unit size
 * setter throws below 1, so a stored default never holds those values.
 */
using System;
using System.Drawing;

namespace TORTALIX.General {
  static public class Standard {

    #region Data Items
    /// <summary>
    /// These initial values hold until a setter replaces them; nothing here resets them afterwards.
    /// </summary>
    private static NegativeFormat _CurrencyNegativeFormat = NegativeFormat.Brackets;
    private static TimeFormat _TimeEntryFormat = TimeFormat.HoursMinutes;
    private static TimeFormat _TimeDisplayFormat = TimeFormat.HoursMinutes;
    private static int _TimeUnitSize = 1;
    private static NegativeFormat _TimeNegativeFormat = NegativeFormat.MinusSign;
    private static Color _NegativeColor = Color.Red;
    #endregion


    #region Standard Format Types
    public static NegativeFormat CurrencyNegativeFormat {
      get { return _CurrencyNegativeFormat; }
      set {
        // Standard is refused here, as in the time format setters and TimeNegativeFormat, so the
        // stored value is always some other format.
        if (value == NegativeFormat.Standard) {
          throw new ArgumentException("The Standard.CurrencyNegativeFormat cannot be Standard");
        } //if
        _CurrencyNegativeFormat = value;
      }
    } //CurrencyNegativeFormat

    public static TimeFormat TimeEntryFormat {
      get { return _TimeEntryFormat; }
      set {
        if (value == TimeFormat.Standard) {
          throw new ArgumentException("The Standard.TimeEntryFormat cannot be Standard");
        } //if
        _TimeEntryFormat = value;
      }
    } //TimeEntryFormat

    public static TimeFormat TimeDisplayFormat {
      get { return _TimeDisplayFormat; }
      set {
        if (value == TimeFormat.Standard) {
          throw new ArgumentException("The Standard.TimeDisplayFormat cannot be Standard");
        } //if
        _TimeDisplayFormat = value;
      }
    } //TimeDisplayFormat

    public static int TimeUnitSize {
      get { return _TimeUnitSize; }
      set {
        // Zero or negative sizes throw, for example 0 is rejected while the default 1 or a value
        // such as 15 is stored.
        if (value < 1) {
          throw new ArgumentException("Standard.TimeUnitSize must be 1 or more");
        } //if
        _TimeUnitSize = value;
      }
    } //TimeUnitSize

    public static NegativeFormat TimeNegativeFormat {
      get { return _TimeNegativeFormat; }
      set {
        if (value == NegativeFormat.Standard) {
          throw new ArgumentException("The Standard.TimeNegativeFormat cannot be Standard");
        } //if
        _TimeNegativeFormat = value;
      }
    } //TimeNegativeFormat

    public static Color NegativeColor {
      get { return _NegativeColor; }
      set { _NegativeColor = value; }
    } //NegativeColor
    #endregion


    public static DataTypeFormatting GetDataTypeFormatting(Type ObjectType) {

      // Matching uses exact Type equality, so byte, uint or a nullable such as int? match none of
      // these checks and fall through to None.
      if (ObjectType == typeof(int)) { return DataTypeFormatting.Int; }
      if (ObjectType == typeof(short)) { return DataTypeFormatting.Int; }
      if (ObjectType == typeof(long)) { return DataTypeFormatting.Int; }
      // double is mapped to Decimal here, like float.
      if (ObjectType == typeof(double)) { return DataTypeFormatting.Decimal; } 

      if (ObjectType == typeof(float)) { return DataTypeFormatting.Decimal; } 
      if (ObjectType == typeof(decimal)) { return DataTypeFormatting.Decimal; } 

      if (ObjectType == typeof(DateTime)) { return DataTypeFormatting.DateTime; }
      if (ObjectType == typeof(TimeSpan)) { return DataTypeFormatting.Time; }

      // Any type not listed above, including string and bool, ends here.
      return DataTypeFormatting.None;

    } //GetDataTypeFormatting

    /// <summary>
    /// Value must not be null, since GetType is called on it directly; a boxed int resolves to Int
    /// through the Type overload.
    /// </summary>
    public static DataTypeFormatting GetDataTypeFormatting(object Value) {
      return GetDataTypeFormatting(Value.GetType());
    } //GetDataTypeFormatting

  } //Standard

} //TORTALIX.General
