' Holds shared helpers: a background colour chosen from the global visual style, the display text
' of a payment type, and bit tests that sort a document type into the groups that TypeBon defines.
' The private constructor and NotInheritable keep the class from being instantiated or derived.
Imports C1.Win.C1Ribbon
Imports Syvoza.slTools.cTools

Public NotInheritable Class Utils
	Private Sub New()

    End Sub

	Public Shared Function GetBackColor() As Color
		Try
			' The Blue style and any unlisted style give the same light blue. If reading the style
			' throws, the colour falls back to DarkGray.
			Select Case gVisualStyle
				Case VisualStyle.Office2007Black
					Return Color.DarkGray
				Case VisualStyle.Office2007Blue
					Return Color.FromArgb(192, 192, 255)
				Case VisualStyle.Office2007Silver
					Return Color.WhiteSmoke
				Case Else
					Return Color.FromArgb(192, 192, 255)
			End Select
		Catch ex As Exception
			Return Color.DarkGray
		End Try
	End Function

	''' <summary>
	''' forceASCII only changes the cheque and cash texts, and a currency payment shows the cash
	''' text. OldDetail1 gives an empty string. Types with no case, such as None, Compose or
	''' Differe, throw with their numeric value appended.
	''' </summary>
	Public Shared Function GetTypeReglStr(ByVal tRegl As TypeRegl, Optional ByVal forceASCII As Boolean = False) As String
		Select Case tRegl
			Case TypeRegl.Acompte : Return My.Resources.TxtReglAcompte
			Case TypeRegl.CarteCadeau : Return My.Resources.TxtReglCarteCadeau
			Case TypeRegl.Avoir : Return My.Resources.TxtReglAvoir
            Case TypeRegl.CarteCredit : Return My.Resources.TxtReglCC
            Case TypeRegl.Cheque : If forceASCII Then Return My.Resources.TxtReglChequeASCII Else Return My.Resources.TxtReglCheque
			Case TypeRegl.Especes, TypeRegl.Devise : If forceASCII Then Return My.Resources.TxtReglEspecesASCII Else Return My.Resources.TxtReglEspeces
            Case TypeRegl.Aucun, TypeRegl.Devis : Return My.Resources.TxtReglAucun
            Case TypeRegl.OldDetail1 : Return ""
            Case Else : Throw New SyvozaException(My.Resources.TypeNonTraité & CInt(tRegl))
		End Select
	End Function

	Public Shared Function IsBonCommande(ByVal typeDeBon As TypeBon) As Boolean
		' CommandeClient (1 << 11) And Gen_Commande is nonzero, so the result is True. General (0)
		' And any mask is 0, so the result is False.
		Return (typeDeBon And TypeBon.Gen_Commande) <> 0
	End Function

	Public Shared Function IsBonLivraisonDeCommande(ByVal typeDeBon As TypeBon) As Boolean
		Return (typeDeBon And TypeBon.Gen_LivraisonDeCommande) <> 0
	End Function

	Public Shared Function IsBonClient(ByVal typeDeBon As TypeBon) As Boolean
		' Gen_BonClient also holds CommandeClient, so a client order is both an order and a client
		' document.
		Return (typeDeBon And TypeBon.Gen_BonClient) <> 0
	End Function

    Public Shared Function IsBonRetro2Mag(ByVal typedebon As TypeBon) As Boolean
        Return (typedebon And TypeBon.Gen_Retro2Mag) <> 0
    End Function

End Class
