''' <summary>
''' Holds one stock grid row: an article id, a store id, the quantity qtt inherited from
''' slStVt.gridElem, the price fields pam, pa, pv and pvs, and a location string. ChangeValue
''' updates a single field chosen by an ElemStockPart value, converting with CDbl or CStr. Any other
''' ElemStockPart value is ignored, so qtt cannot be changed through it.
''' </summary>
Friend Class gridElemStock
    Inherits slStVt.gridElem

    Public idArt As Long
    Public idMag As Integer
    Public pam As Double
    Public pa As Double
    Public pv As Double
    Public pvs As Double
    Public emplacement As String
    Public Sub New(ByVal idArt As Long, ByVal idmag As Integer, ByVal qtt As Decimal, _
                   ByVal pam As Double, ByVal pa As Double, ByVal pv As Double, ByVal pvs As Double, ByVal emplacement As String)
        Me.qtt = qtt
        Me.idArt = idArt
        Me.idMag = idmag
        Me.pam = pam
        Me.pa = pa
        Me.pv = pv
        Me.pvs = pvs
        Me.emplacement = emplacement
    End Sub

    Public Sub ChangeValue(ByVal what As ElemStockPart, ByVal newVal As Object)
        Select Case what
            Case ElemStockPart.pa
                pa = CDbl(newVal)
            Case ElemStockPart.pam
                pam = CDbl(newVal)
            Case ElemStockPart.pv
                pv = CDbl(newVal)
            Case ElemStockPart.pvs
                pvs = CDbl(newVal)
            Case ElemStockPart.emplacement
                emplacement = CStr(newVal)
        End Select
    End Sub
End Class
