/*
 * Holds a name in an attribute and a set of JSON layout settings: indent width, whether objects
 * and arrays span several lines, and where spaces go. JsonFormat also exposes two shared presets
 * that its static constructor builds.
 */
using System;

/// <summary>
/// Without an AttributeUsage declaration this attribute can be applied to any target, but only once
/// per target.
/// </summary>
public class JsonFieldAttribute : Attribute
{
    string name;

    public JsonFieldAttribute(string name)
    {
        this.name = name;
    }

    public string Name
    {
        get { return name; }
    }
}

public class JsonFormat
{
    public static JsonFormat Default;
    public static JsonFormat Pretty;

    int indentSpaceCount;
    bool isObjectMultiLine;
    bool isArrayMultiLine;
    bool isSpaceAfterPropertyName;
    bool isSpaceBetweenElements;
    /// <summary>
    /// Arguments map one-to-one onto the fields in order. No value is checked, so a negative indent
    /// count is stored as given.
    /// </summary>
    public JsonFormat(
        int indentSpaceCount, bool isObjectMultiLine, bool isArrayMultiLine,
        bool isSpaceAfterPropertyName, bool isSpaceBetweenElements)
    {
        this.indentSpaceCount = indentSpaceCount;
        this.isObjectMultiLine = isObjectMultiLine;
        this.isArrayMultiLine = isArrayMultiLine;
        this.isSpaceAfterPropertyName = isSpaceAfterPropertyName;
        this.isSpaceBetweenElements = isSpaceBetweenElements;
    }

    public int IndentSpaceCount
    {
        get { return indentSpaceCount; }
        set { indentSpaceCount = value; }
    }

    public bool IsObjectMultiLine
    {
        get { return isObjectMultiLine; }
        set { isObjectMultiLine = value; }
    }

    public bool IsArrayMultiLine
    {
        get { return isArrayMultiLine; }
        set { isArrayMultiLine = value; }
    }

    public bool IsSpaceAfterPropertyName
    {
        get { return isSpaceAfterPropertyName; }
        set { isSpaceAfterPropertyName = value; }
    }

    public bool IsSpaceBetweenElements
    {
        get { return isSpaceBetweenElements; }
        set { isSpaceBetweenElements = value; }
    }

    /// <summary>
    /// Default and Pretty are public, writable and mutable, so a property set on either preset
    /// changes it for every caller using it.
    /// </summary>
    static JsonFormat()
    {
        JsonFormat.Default = new JsonFormat(0, false, false, false, false);
        JsonFormat.Pretty = new JsonFormat(2, true, true, true, true);
    }
}
