' Loads one recipient's billing terms once, in the constructor, from the stored procedure
' GetFactTalonInfo, and exposes them as read-only values. Nothing is recalculated afterwards, so
' an instance reflects the database at the moment it was built. The transport amount is the only
' derived value, and it also depends on the invoice total and the piece count supplied by the
' caller.
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slCommun

Public Class cCalcFact

    Private _transport As Double = 0.0
    Public ReadOnly Property Transport As Double
        Get
            Return _transport
        End Get
    End Property

    ''' <summary>
    ''' This initial value is the base TVA rate multiplied by 100, and the constructor always
    ''' replaces it with transportTVA.
    ''' </summary>
    Private _tvaTransport As Double = slCommun.defs.gTVAMgr.GetBaseTVA() * 100
    Public ReadOnly Property PTVATransport As Double
        Get
            Return _tvaTransport
        End Get
    End Property

    Private _escompte As Double = 0.0
    Public ReadOnly Property PEscompte As Double
        Get
            Return _escompte
        End Get
    End Property

    Private _remise As Double = 0.0
    Public ReadOnly Property PRemise As Double
        Get
            Return _remise
        End Get
    End Property

    Private _tp As Double = 0.0
    Public ReadOnly Property PTP As Double
        Get
            Return _tp
        End Get
    End Property

    Private _typeTVA As TypeTVA
    ''' <summary>
    ''' This is True only when the type is TypeTVA.Normal, and every other type gives False.
    ''' </summary>
    Public ReadOnly Property HasTVA As Boolean
        Get
            Return _typeTVA = TypeTVA.Normal
        End Get
    End Property

    Public Sub New(idDest As Integer, montantHT As Double, nbrPieces As Decimal)
        ' Every value comes back through output parameters once Exec has run, and the only input
        ' is idDest.
        Using tpe As New cProcExec("GetFactTalonInfo")
            tpe.AddParam("idDest", idDest)
            tpe.AddParam("pRemise", 0D, System.Data.ParameterDirection.Output)
            tpe.AddParam("pEscompte", 0D, System.Data.ParameterDirection.Output)
            tpe.AddParam("typeTVA", 0, System.Data.ParameterDirection.Output)
            tpe.AddParam("transportMontant", 0D, System.Data.ParameterDirection.Output)
            tpe.AddParam("transportPTotal", 0D, System.Data.ParameterDirection.Output)
            tpe.AddParam("transportMontantPiece", 0D, System.Data.ParameterDirection.Output)
            tpe.AddParam("transportTVA", 0D, System.Data.ParameterDirection.Output)
            tpe.AddParam("pTP", 0D, System.Data.ParameterDirection.Output)
            tpe.Exec()

            _remise = tpe.DblParamValue("pRemise")
            _escompte = tpe.DblParamValue("pescompte")
            ' The integer is narrowed with CByte before the enum cast, so a value outside 0 to 255
            ' throws an OverflowException.
            _typeTVA = CType(CByte(tpe.IntParamValue("typeTVA")), TypeTVA)
            _tvaTransport = tpe.DblParamValue("transportTVA")
            _tp = tpe.DblParamValue("pTP")

            ' Transport adds a fixed amount, a percentage of montantHT and a per-piece amount. For
            ' example, 10 + (5 × 200 / 100) + (0.5 × 4 pieces) gives 10 + 10 + 2 = 22.
            _transport = tpe.DblParamValue("transportMontant") +
                         ((tpe.DblParamValue("transportPTotal") * montantHT) / 100) +
                         (tpe.DblParamValue("transportMontantPiece") * Convert.ToDouble(nbrPieces))
        End Using
    End Sub
End Class
