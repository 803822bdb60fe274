' Filters a SQL field to an inclusive currency range. EnterValues opens the interval dialog
' pre-filled with the current bounds, which start at zero. If a callback is set, it checks both
' bounds. EnterValues then stores the bounds and shows them in the caption, and GetFilter writes
' them into the SQL condition.
Imports Syvoza.slTools
Public Class ucFidelFilterIntervalCurrency
    Inherits ucFidelFilter

    Private _min As Decimal = 0
    Private _max As Decimal = 0

    Public Overrides Function GetFilter() As String
        ' Bounds keep their cents after EnterValues. For example, Total with 10 and 50 gives Total >=
        ' CONVERT(DECIMAL(19,2), 10) AND Total <= CONVERT(DECIMAL(19,2), 50).
        Return String.Format(System.Globalization.CultureInfo.InvariantCulture, "{0} >= CONVERT(DECIMAL(19,2), {1}) AND {0} <= CONVERT(DECIMAL(19,2), {2})", SQLFieldName, _min, _max)
    End Function

    Protected Overrides Function EnterValues() As Boolean
        Using frm = New frmEnterInterval
            frm.SetFormat(C1.Win.C1Input.FormatTypeEnum.Currency)
            frm.De = _min
            frm.A = _max
            If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If FidelFilterValueCheckCallback IsNot Nothing Then
                    ' Both bounds must pass. Returning False makes the base control uncheck the
                    ' box and leaves the previous bounds in place.
                    If Not (FidelFilterValueCheckCallback(frm.De) AndAlso FidelFilterValueCheckCallback(frm.A)) Then
                        SyvozaMessage.Show(ValidationMessage, "Erreur de validation")
                        Return False
                    End If
                End If
                ' The bounds are kept with their cents, so 12.50 stays 12.50.
                _min = CDec(frm.De)
                _max = CDec(frm.A)
                ' The caption uses the current culture's currency format, unlike the SQL text.
                chkItem.Text = String.Format("{0} entre {1:c} et {2:c}", DisplayText, _min, _max)
                Return True
            End If
            ' A cancelled dialog also unchecks the box through the base handler.
            Return False
        End Using
    End Function

End Class
