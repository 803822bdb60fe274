Imports System.ComponentModel
Imports System.Windows.Forms
Imports Syvoza.slTools
Imports C1.Win.C1Input

''' <summary>
''' Si le champ est une entité, code postal ou numéro de département
''' </summary>
''' <remarks></remarks>
Public Class UcFidelFilterIntervalInt
    ''' <summary>
    ''' Both bounds start at 0, so a filter whose values were never entered selects only 0.
    ''' </summary>
    Private _min As Integer = 0
    Private _max As Integer = 0
    Private _IsDepartement As Boolean = False



	''' <summary>
	''' retournee la clause WHERE SQL déclenchant le test sur ce champ
	''' </summary>
	''' <returns>chaine contenant la clause</returns>
	''' <remarks></remarks>
	Public Overrides Function GetFilter() As String
		If IsDepartement Then
			' Department ranges are tested by the SQL function dbo.CPIsInRange, which must return
			' 1 for a match.
			Return String.Format("dbo.CPIsInRange({0}, {1}, {2})=1", Me.SQLFieldName, _min, _max)
		Else
			' Both bounds are inclusive: 75 to 77 matches 75, 76 and 77. If the lower bound
			' exceeds the upper one, no row matches.
			Return String.Format("{0} >= {1} AND {0} <= {2}", Me.SQLFieldName, _min, _max)
		End If
	End Function

	<Category("Syvoza")> _
	<Description("Représente un département")> _
	<Browsable(True)> _
	Public Property IsDepartement() As Boolean
		Get
			Return _IsDepartement
		End Get
		Set(ByVal value As Boolean)
			_IsDepartement = value
		End Set
	End Property


	''' <summary>
	''' Affichage de la boite de dialogue demandant un intervalle numérique
	''' </summary>
	''' <returns>True si la saisie est validee</returns>
	''' <remarks></remarks>
	Protected Overrides Function EnterValues() As Boolean
		Using f As New frmEnterInterval
			f.SetFormat(CType(10, FormatTypeEnum))
			f.De = _min
			f.A = _max
			If f.ShowDialog = System.Windows.Forms.DialogResult.OK Then
				' Both bounds must pass the callback. Otherwise _min and _max stay unchanged.
				If Me.FidelFilterValueCheckCallback IsNot Nothing AndAlso (Not Me.FidelFilterValueCheckCallback(f.De) OrElse Not Me.FidelFilterValueCheckCallback(f.A)) Then
					SyvozaMessage.Show(Me.ValidationMessage, "Erreur de validation")
					Return False
				Else
					_min = f.De
					_max = f.A
					chkItem.Text = String.Format("{0} entre {1} et {2}", Me.DisplayText, _min, _max)
					Return True
				End If
			Else
				Return False
			End If
		End Using
	End Function
End Class
