Imports Syvoza.slTools
Imports System.Windows.Forms

''' <summary>
''' Affichage d’un champ de type date
''' </summary>
''' <remarks></remarks>
Public Class UcFidelFilterDate
	''' <summary>
	''' Date de début affichée
	''' </summary>
	''' <remarks></remarks>
	Private _startDate As Date = Now

	''' <summary>
	''' Date de fin affichée
	''' </summary>
	''' <remarks></remarks>
	Private _endDate As Date = Now

	''' <summary>
	''' retournee la clause WHERE SQL déclenchant le test sur ce champ
	''' </summary>
	''' <returns>chaine contenant la clause</returns>
	''' <remarks></remarks>
	Public Overrides Function GetFilter() As String
		' The end bound is the day after _endDate with a strict "<", so the whole last day is
		' included whatever its time: an end of 15/03 gives "< 16/03". Style 103 reads dd/mm/yyyy,
		' so the short date format must produce that order.
		Return String.Format("{0} >= CONVERT(DATETIME, '{1:d}', 103) AND {0} < CONVERT(DATETIME, '{2:d}', 103)", Me.SQLFieldName, _startDate, _endDate.AddDays(1))
	End Function

	''' <summary>
	''' Affichage de la boite de dialogue demandant une plage de dates
	''' </summary>
	''' <returns>True si la saisie est validee</returns>
	''' <remarks></remarks>
	Protected Overrides Function EnterValues() As Boolean
		Using f As New frmEnterDates
			If f.ShowDialog(_startDate, _endDate) = System.Windows.Forms.DialogResult.OK Then
				' Both dates must pass the callback. On rejection the previous range and label are
				' kept.
				If Me.FidelFilterValueCheckCallback IsNot Nothing AndAlso (Not Me.FidelFilterValueCheckCallback(f.StartDate) OrElse Not Me.FidelFilterValueCheckCallback(f.EndDate)) Then
					SyvozaMessage.Show(Me.ValidationMessage, "Erreur de validation")
					Return False
				Else
					_startDate = f.StartDate
					_endDate = f.EndDate
					chkItem.Text = String.Format("{0} du {1:d} au {2:d}", Me.DisplayText, _startDate, _endDate)
					Return True
				End If
			Else
				Return False
			End If
		End Using
	End Function
End Class
