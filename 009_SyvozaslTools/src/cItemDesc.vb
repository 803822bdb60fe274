Option Strict On

''' <summary>
''' One field of a record read by cFileConverter: its type, its width in a fixed-width file and
''' the value of the current record, converted by ProcessValue.
''' </summary>
Public Class cItemDesc

    Public itemType As ItemTypes
    Public width As Integer
    Public value As String = ""

    Public Sub New(ByVal itemType As ItemTypes)
        Me.New(itemType, 0)
    End Sub

    Public Sub New(ByVal itemType As ItemTypes, ByVal width As Integer)
        Me.itemType = itemType
        Me.width = width
    End Sub

    ''' <summary>
    ''' Stores the field read from the file. Numbers are checked and normalised ("007" gives "7");
    ''' tmoneyCent turns cents into an amount ("1250" gives "12.5"). A field that is not a number
    ''' where one is expected throws FormatException.
    ''' </summary>
    Public Sub ProcessValue(ByVal field As String)
        Dim s As String = If(field, "").Trim
        Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Select Case itemType
            Case ItemTypes.tint
                value = Integer.Parse(s, Globalization.NumberStyles.Integer, inv).ToString(inv)
            Case ItemTypes.tlong
                value = Long.Parse(s, Globalization.NumberStyles.Integer, inv).ToString(inv)
            Case ItemTypes.tmoney, ItemTypes.tdec
                value = Decimal.Parse(s.Replace(","c, "."c), Globalization.NumberStyles.Number, inv).ToString(Globalization.CultureInfo.CurrentCulture)
            Case ItemTypes.tmoneyCent
                value = (Decimal.Parse(s, Globalization.NumberStyles.Integer, inv) / 100D).ToString(Globalization.CultureInfo.CurrentCulture)
            Case Else
                value = s
        End Select
    End Sub

End Class
