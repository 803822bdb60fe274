' Applies a fixed-rate discount, taken from the customer's record, across every line of a sale. It
' builds no voucher, no running balance and no expiry. ComputeFidelite receives the rate through
' its third argument and writes the discount into each line. GetRemiseVente then reports the total
' set there. The remaining members return constant or empty values.
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slTools

Public Class ucFidelTauxFixe
    Inherits ucBaseFidel

    Public Overrides ReadOnly Property ApplyFormuleImmediatly As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property GenerateBon As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property DureeLimiteValidite As Integer
        Get
            Return 0
        End Get
    End Property

    Public Overrides Sub Initialize(ByVal formule As String)
        'nothing to do here
    End Sub

    Public Overrides Function GetFormule() As String
        Const kTypeFideliteTauxFixe As Integer = 3
        ' The formula carries only the type code 3 and a separator, because the rate is stored
        ' with the customer.
        Return CStr(kTypeFideliteTauxFixe) & "|"
    End Function

    Public Overrides Function GetReadableFormule(Optional ByVal ticket As Boolean = False) As String
        If ticket Then
            Return ""
        Else
            Return "Taux de remise fixe paramétré dans la fiche du client."
        End If
    End Function

    Public Overrides Function GetRemiseVente(Optional ByVal ticket As Boolean = False) As String
        Dim txt As String

        If Me.montantRemise = 0 Then
            txt = ""
        ElseIf ticket Then
            txt = String.Format(My.Resources.TxtRemise & ": {0:c}.", Me.montantRemise)
        Else
            txt = String.Format(My.Resources.TxtLeMontantDeLaRemiseSurCetteVenteSeraDe0C, Me.montantRemise)
        End If
        Return txt
    End Function

    Public Overrides Function GetStatusFidelite() As String
        Return ""
    End Function

    Public Overrides Function DateDepassee(ByVal dateAchat As Date) As Boolean
        Return False                            'jamais de dépassement de date
    End Function

    Public Overrides Function CurrentFidelite(ByVal qte As Double, ByVal tot As Double, datePremierAchat As Date, Optional idFidel As Integer = 0) As SMSFidelExtendedData
        Return New SMSFidelExtendedData
    End Function

    ''' <summary>
    ''' Only artList and taux are read. The quantity and date arguments of the base signature go
    ''' unused.
    ''' </summary>
    Public Overrides Sub ComputeFidelite(ByVal artList As SortedList, ByVal bidon As Double, ByVal taux As Double, ByVal bidon2 As Date)
        Dim art As ligneVente
        Dim totalVente As Double = 0
        For Each art In artList.Values
            totalVente = Math.Round(totalVente + art.pVendu, 2)
        Next
        ' The total discount is rounded once, using the configured number of decimals, so that the
        ' sum of the per-line discounts can be matched to it exactly.
        Me.montantRemise = Math.Round(totalVente * taux, slCommun.defs.gGlobalOptions.ArrondiRemise, MidpointRounding.AwayFromZero)

        'on applique le taux sur tout ça
        Dim i As Integer
        Dim montantLigne As Double
        Dim sommeRemise As Double = 0

        ' SortedList.Item takes a key, so each line is looked up by the integer key i. The lines
        ' are expected to be keyed 1 to Count.
        For i = 1 To artList.Count
            art = CType(artList.Item(i), ligneVente)
            If i = artList.Count Then       'Ajustement sur la dernière ligne pour se caler avec le montant avant/après remise
                montantLigne = Me.montantRemise - sommeRemise
            Else
                montantLigne = Math.Round(art.pVendu * taux, slCommun.defs.gGlobalOptions.ArrondiRemise, MidpointRounding.AwayFromZero)
                sommeRemise = sommeRemise + montantLigne        'On cumule ici la somme des remises calculées sur chaque ligne
            End If
            art.remise = montantLigne
            art.pVendu = art.pVendu - montantLigne
            art.utilise = True
        Next
    End Sub

    Public Overrides Function AnnulReprise(ByVal montantVente As Double, ByVal montantRemise As Double) As Double
        ' The sale amount is returned unchanged: a fixed-rate discount makes no adjustment on
        ' cancellation or return.
        Return montantVente
    End Function

End Class
