' Holds the values behind one grid row for "bon" documents, stock and retro screens. gridElem
' carries a quantity and whether it was set, and gridElemBon adds stock quantity, pa and pv. The
' subclasses fill these fields either from named columns of a C1DataRow or from constructor
' arguments, and the TypeBon checks decide which extra columns are read.
Imports Syvoza.slBase
Imports Syvoza.slConnect
Imports Syvoza.slCommun
Imports Syvoza.slTools

Public MustInherit Class gridElem
    Public qtt As Decimal
    Private qttSet As Boolean
    ''' <summary>
    ''' Only a subclass can set this flag; of the types here, only gridElemBonConsult sets it to
    ''' True, so the rest report False even when qtt holds a value.
    ''' </summary>
    Public Property hasQtt() As Boolean
        Get
            Return qttSet
        End Get
        Protected Set(ByVal value As Boolean)
            qttSet = value
        End Set
    End Property
End Class

Public MustInherit Class gridElemBon
    Inherits gridElem
    Public qttStock As Decimal
    Public pa As Double
    Public pv As Double
End Class


Public Class gridElemBonConsult
    Inherits gridElemBon
    Public idArt As Integer
    Public qttRest, qttStockApresModif, qttStockFourn As Decimal

    ''' <summary>
    ''' Each column must hold a value, because CInt, CDec and CDbl throw on DBNull.
    ''' </summary>
    Public Sub New(ByVal row As C1.Data.C1DataRow, ByVal typeDeBon As TypeBon)
        idArt = CInt(row("idArt"))
        qtt = CDec(row("quantite"))
        qttStock = CDec(row("qteStock"))
        ' The stock left after the edit starts equal to the stored stock.
        qttStockApresModif = qttStock
        pa = CDbl(row("PrixAchat"))
        pv = CDbl(row("PrixVente"))
        hasQtt = True
        ' quantiteRest is read only for these bon types and qteStockFourn only for the Retro2Mag
        ' type; for any other type the column need not exist and the field stays 0.
        If slBase.Utils.IsBonCommande(typeDeBon) OrElse slBase.Utils.IsBonLivraisonDeCommande(typeDeBon) Then qttRest = CDec(row("quantiteRest"))
        If slBase.Utils.IsBonRetro2Mag(typeDeBon) Then qttStockFourn = CDec(row("qteStockFourn"))
    End Sub
End Class

Public Class gridElemBonSaisie
    Inherits gridElemBon
    Public idArt As Long
    Public idMag As Integer
    Public paStock As Double
    Public pvStock As Double
    Public pamStock As Double
    Public pvSoldeStock As Double
    Public paExp As Double

    Public Sub New(ByVal idArt As Long, ByVal idMag As Integer, ByVal qtt As Decimal, ByVal pa As Double, ByVal pv As Double _
                   , ByVal pvSoldeStock As Double)
        ' Short form: paExp and every stock figure are 0.
        Me.New(idArt, idMag, qtt, 0, pa, pv, pvSoldeStock, 0, 0, 0, 0)
    End Sub

    Public Sub New(ByVal idArt As Long, ByVal idMag As Integer, ByVal qtt As Decimal, ByVal paExp As Double, _
                   ByVal pa As Double, ByVal pv As Double, ByVal pvSoldeStock As Double _
                   , ByVal qttStock As Decimal, ByVal paStock As Double, ByVal pvStock As Double, ByVal pamStock As Double)
        Me.idArt = idArt
        Me.pa = pa
        Me.qtt = qtt
        Me.pv = pv
        Me.qttStock = qttStock
        Me.idMag = idMag
        Me.paStock = paStock
        Me.pvStock = pvStock
        Me.pamStock = pamStock
        Me.pvSoldeStock = pvSoldeStock
        Me.paExp = paExp
    End Sub

    ''' <summary>
    ''' idDest is stored in idMag, qttStockExp becomes qttStock, and pvSoldeStock and the other
    ''' stock prices are 0.
    ''' </summary>
    Public Sub New(ByVal idArt As Long, ByVal idDest As Integer, ByVal qtt As Decimal, ByVal paExp As Double, _
                   ByVal pa As Double, ByVal pv As Double, ByVal qttStockExp As Decimal)
        Me.New(idArt, idDest, qtt, paExp, pa, pv, 0, qttStockExp, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Only the pa and pv selectors change anything; any other value leaves the element unchanged.
    ''' </summary>
    Public Sub ChangeValue(ByVal what As gridElemBonSaisieEnum, ByVal newVal As Double)
        Select Case what
            Case gridElemBonSaisieEnum.pa
                pa = newVal
            Case gridElemBonSaisieEnum.pv
                pv = newVal
        End Select
    End Sub
End Class

Public Class gridElemRetro
    Public qttStock As Decimal
    Public pvStock As Double
    Public pamStock As Double
    Public dernierPA As Double
    ''' <summary>
    ''' The argument order (qttStock, dernierPA, pamStock, pvStock) differs from the order of the
    ''' field declarations.
    ''' </summary>
    Public Sub New(ByVal qttStock As Decimal, ByVal dernierPA As Double, ByVal pamStock As Double, ByVal pvStock As Double)
        Me.qttStock = qttStock
        Me.pvStock = pvStock
        Me.pamStock = pamStock
        Me.dernierPA = dernierPA
    End Sub
End Class

Public Class gridElemStockCom
    Inherits gridElemBon
    Public idLigne As Integer
    Public qttRest As Decimal

    Public Sub New(ByVal row As C1.Data.C1DataRow)
        ' The line identifier is read from the idArt column.
        idLigne = CInt(row("idArt"))
        qtt = CDec(row("qteCom"))
        ' Prices are totals divided by the ordered quantity, for example PAT 30 and qteCom 4 give
        ' 7.5 before CV.CMoney; a qteCom of 0 makes this Double division give infinity or NaN
        ' instead of throwing.
        pa = CV.CMoney(CDbl(row("PAT")) / qtt)
        pv = CV.CMoney(CDbl(row("PVT")) / qtt)
        qttRest = CDec(row("qteRest"))
    End Sub
End Class
