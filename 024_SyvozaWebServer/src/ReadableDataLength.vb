''' <summary>
''' Formats a byte count as text using the invariant culture, so the output does not change with the
''' machine's locale. Each unit takes over once the value reaches 0.96 of it: 984 bytes gives "0.96
''' KB" and 1,500,000 gives "1.43 MB". Gigabytes run only up to 512 GB, and larger values switch to
''' terabytes. Small and negative counts print as whole bytes, and other units print with two
''' decimals.
''' </summary>
Friend Class ReadableDataLength
    Private Sub New()

    End Sub
    Public Shared Function Calculate(bytes As Long) As [String]
        Dim decimalBytes As Decimal = bytes
        If decimalBytes < 1024 * 0.96 Then
            Return bytes.ToString(Globalization.CultureInfo.InvariantCulture) & " bytes"
        Else
            If decimalBytes < 1024 * 1024 * 0.96 Then
                Return [Decimal].Divide(decimalBytes, 1024).ToString("0.00", Globalization.CultureInfo.InvariantCulture) & " KB"
            Else
                If decimalBytes < 1024 * 1024 * 1024 * 0.96 Then
                    Return [Decimal].Divide(decimalBytes, 1024 * 1024).ToString("0.00", Globalization.CultureInfo.InvariantCulture) & " MB"
                Else
                    If decimalBytes < 1024 * 1024 * CLng(1024) * 1024 * 0.5D Then
                        Return [Decimal].Divide(decimalBytes, 1024 * 1024 * CLng(1024)).ToString("0.00", Globalization.CultureInfo.InvariantCulture) & " GB"
                    Else
                        Return [Decimal].Divide(decimalBytes, 1024 * 1024 * CLng(1024) * 1024).ToString("0.00", Globalization.CultureInfo.InvariantCulture) & " TB"
                    End If
                End If
            End If
        End If
    End Function
End Class
