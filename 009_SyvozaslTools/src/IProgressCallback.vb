''' <summary>
''' Declares progress-reporting calls: Begin with or without a range, SetRange, StepTo or Increment
''' to move, SetText to label, and End to close.
''' </summary>
Public Interface IProgressCallback
    Sub Begin(ByVal minimum As Integer, ByVal maximum As Integer)
    Sub Begin()
    Sub SetRange(ByVal minimum As Integer, ByVal maximum As Integer)
    Sub SetText(ByVal text As String)
    Sub StepTo(ByVal val As Integer)
    Sub Increment(ByVal val As Integer)
    ReadOnly Property IsAborting As Boolean
    Sub [End]()
End Interface
