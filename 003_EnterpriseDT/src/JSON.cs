using System;
using System.Runtime.CompilerServices;

public class JsonFieldAttribute : Attribute
{
    string name;

    [method: MethodImpl(MethodImplOptions.NoInlining)]
    public JsonFieldAttribute(string name)
    {
        // The name is stored as given, including null or empty.
        this.name = name;
    }

    public string Name
    {
        [MethodImpl(MethodImplOptions.NoInlining)]
        get { return name; }
    }
}

public class JsonFormat
{
    /// <summary>
    /// Both presets are single shared instances with public setters, so changing a property on
    /// Default or Pretty changes it for every caller that reads that preset.
    /// </summary>
    public static JsonFormat Default;
    public static JsonFormat Pretty;

    int indentSpaceCount;
    bool isObjectMultiLine;
    bool isArrayMultiLine;
    bool isSpaceAfterPropertyName;
    bool isSpaceBetweenElements;
    [method: MethodImpl(MethodImplOptions.NoInlining)]
    public JsonFormat(
        int indentSpaceCount, bool isObjectMultiLine, bool isArrayMultiLine,
        bool isSpaceAfterPropertyName, bool isSpaceBetweenElements)
    {
        // Values are stored without checks, so a negative indent or any mix of flags is kept as
        // given.
        this.indentSpaceCount = indentSpaceCount;
        this.isObjectMultiLine = isObjectMultiLine;
        this.isArrayMultiLine = isArrayMultiLine;
        this.isSpaceAfterPropertyName = isSpaceAfterPropertyName;
        this.isSpaceBetweenElements = isSpaceBetweenElements;
    }

    public int IndentSpaceCount
    {
        [method: MethodImpl(MethodImplOptions.NoInlining)]
        get { return indentSpaceCount; }
        [method: MethodImpl(MethodImplOptions.NoInlining)]
        set { indentSpaceCount = value; }
    }

    public bool IsObjectMultiLine
    {
        [method: MethodImpl(MethodImplOptions.NoInlining)]
        get { return isObjectMultiLine; }
        [method: MethodImpl(MethodImplOptions.NoInlining)]
        set { isObjectMultiLine = value; }
    }

    public bool IsArrayMultiLine
    {
        [method: MethodImpl(MethodImplOptions.NoInlining)]
        get { return isArrayMultiLine; }
        [method: MethodImpl(MethodImplOptions.NoInlining)]
        set { isArrayMultiLine = value; }
    }

    public bool IsSpaceAfterPropertyName
    {
        [method: MethodImpl(MethodImplOptions.NoInlining)]
        get { return isSpaceAfterPropertyName; }
        [method: MethodImpl(MethodImplOptions.NoInlining)]
        set { isSpaceAfterPropertyName = value; }
    }

    public bool IsSpaceBetweenElements
    {
        [method: MethodImpl(MethodImplOptions.NoInlining)]
        get { return isSpaceBetweenElements; }
        [method: MethodImpl(MethodImplOptions.NoInlining)]
        set { isSpaceBetweenElements = value; }
    }

    [method: MethodImpl(MethodImplOptions.NoInlining)]
    static JsonFormat()
    {
        // Default has every option off for compact output; Pretty indents two spaces and turns
        // every line break and spacing option on.
        JsonFormat.Default = new JsonFormat(0, false, false, false, false);
        JsonFormat.Pretty = new JsonFormat(2, true, true, true, true);
    }
}
