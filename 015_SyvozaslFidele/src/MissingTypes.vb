''' <summary>
''' A pair read from a LINQ query (frmSMSBatchList: an SMS batch with the name of its template).
''' </summary>
Public Class BatchWithModelName(Of T1, T2)
    Public b As T1
    Public nomMod As T2

    Public Sub New(ByVal b As T1, ByVal nomMod As T2)
        Me.b = b
        Me.nomMod = nomMod
    End Sub
End Class

''' <summary>
''' Result of the external mail/mobile validation hooks (defs.MailValidationHandler and
''' defs.MobileValidationHandler), as frmClient reads it.
''' </summary>
Public Enum ebMailValidationResult
    Ok = 0
    Warning = 1
    [Error] = 2
End Enum
