namespace TORTALIX.General {
  /// <summary>How a negative amount is written; Standard means the setting in <see cref="Standard"/>.</summary>
  public enum NegativeFormat {
    Standard,
    MinusSign,
    Brackets
  }

  /// <summary>How a time is entered or shown; Standard/Default mean the setting in <see cref="Standard"/>.</summary>
  public enum TimeFormat {
    Standard,
    Default,
    HoursMinutes,
    HoursMinutesSeconds,
    Units
  }

  /// <summary>The kind of formatting a value's type calls for.</summary>
  public enum DataTypeFormatting {
    None,
    Int,
    Decimal,
    DateTime,
    Time
  }

  /// <summary>The number base of a byte dump line.</summary>
  public enum ByteDumpNumberBase {
    Decimal,
    Hex
  }
}
