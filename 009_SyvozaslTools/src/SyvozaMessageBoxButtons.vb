' ----------------------------------------------------
Public Enum SyvozaMessageBoxButtons
    ''' <summary>
    ''' These values differ from the Windows Forms MessageBoxButtons values, so the two cannot be
    ''' cast to each other.
    ''' </summary>
    OK = 0
    OKCancel = 1
    YesNo = 2
    NoYes = 3
    YesNoCancel = 4
    NoYesCancel = 5
    AbortRetryIgnore = 6
    ' Other names used by callers for the same buttons.
    OKOnly = OK
    smMB_ok = OK
    Yes_No = YesNo
    ' Yes, No and Cancel under a message in several paragraphs.
    YesNoCancelDetails = YesNoCancel
End Enum
