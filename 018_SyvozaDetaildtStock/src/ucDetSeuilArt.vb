' Shows an article's stock against three alarm thresholds, adding threshold, stock, client-order
' and gap fields to ucDetArt. RefreshData fills these fields from one gridElemSeuil and colours
' negative gaps, CleanData empties them, and UseQteCom only shows or hides the order-quantity box.
Imports Syvoza.slStVt

Public Class ucDetSeuilArt
    Inherits Syvoza.slStVt.ucDetArt
    Private _useQteCom As Boolean


    ''' <summary>
    ''' Utiliser la quantite en commande client. 
    ''' A Vrai, Laffichage de col Qté sera afficher
    ''' </summary>
    Public Property UseQteCom() As Boolean
        Get
            Return _useQteCom
        End Get
        Set(ByVal Value As Boolean)
            _useQteCom = Value
            ' Only the box and its label are hidden; RefreshData still adds qttCom into every gap
            ' whatever this flag holds.
            tbCom.Visible = _useQteCom
            lblTCom.Visible = _useQteCom

        End Set
    End Property

    Public Sub RefreshData(ByVal elemSeuil As defs.gridElemSeuil)
        tbNiveau1.Value = elemSeuil.alarm1
        tbNiveau2.Value = elemSeuil.alarm2
        tbNiveau3.Value = elemSeuil.alarm3

        tbCQStock.Value = elemSeuil.qtt
        tbCom.Value = elemSeuil.qttCom

        ' Each gap is stock plus ordered quantity minus its threshold, e.g. qtt 10, qttCom 5 and
        ' alarm1 20 give -5, shown red below.
        tbEcart1.Value = (elemSeuil.qtt + elemSeuil.qttCom - elemSeuil.alarm1)
        tbEcart2.Value = (elemSeuil.qtt + elemSeuil.qttCom - elemSeuil.alarm2)
        tbEcart3.Value = (elemSeuil.qtt + elemSeuil.qttCom - elemSeuil.alarm3)

        ' Each branch sets the colour on every call, so a gap that was red returns to the default
        ' text colour once it is no longer negative.
        If CInt(tbEcart1.Value) < 0 Then
            tbEcart1.ForeColor = Color.Red
        Else
            tbEcart1.ForeColor = SystemColors.WindowText
        End If

        If CInt(tbEcart2.Value) < 0 Then
            tbEcart2.ForeColor = Color.Red
        Else
            tbEcart2.ForeColor = SystemColors.WindowText

        End If

        If CInt(tbEcart3.Value) < 0 Then
            tbEcart3.ForeColor = Color.Red
        Else
            tbEcart3.ForeColor = SystemColors.WindowText
        End If


    End Sub

    Public Sub CleanData()

        ' Only the values are cleared; the gap colours keep their last state until the next
        ' RefreshData.
        tbNiveau1.Value = Nothing
        tbNiveau2.Value = Nothing
        tbNiveau3.Value = Nothing
        tbCQStock.Value = Nothing
        tbCom.Value = Nothing
        tbEcart1.Value = Nothing
        tbEcart2.Value = Nothing
        tbEcart3.Value = Nothing
    End Sub

End Class
