' Loyalty control for a customer with no loyalty formula. Every ucBaseFidel override returns a
' neutral value, so callers can treat this case like the others. The formula saves as tag 0 with
' no parameters, no discount is ever computed or accumulated, and sale amounts are left unchanged.
Imports System.ComponentModel


Public Class ucFidelAucun
    Inherits ucBaseFidel

#Region "Designer"

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub



#End Region
#Region "Propriétés"

    ''' <summary>
    ''' No formula means nothing is applied at sale time, no voucher is generated and there is no
    ''' validity period.
    ''' </summary>
    Public Overrides ReadOnly Property ApplyFormuleImmediatly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property GenerateBon() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property DureeLimiteValidite() As Integer
        Get
            Return 0
        End Get
    End Property

#End Region
#Region "Méthodes"

    ''' <summary>
    ''' The stored formula carries no parameters, so the string is ignored whatever it holds.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal formule As String)
        ' il ne doit y avoir aucune information :
        ' par ex: 0|
    End Sub

    Public Overrides Function GetFormule() As String
        Return CStr(0) & "|"
    End Function


    ''' <summary>
    ''' A ticket prints nothing, while the screen shows a resource text saying that no formula is
    ''' defined.
    ''' </summary>
    Public Overrides Function GetReadableFormule(Optional ByVal ticket As Boolean = False) As String
        If ticket Then
            Return ""
        Else
            Return My.Resources.TxtPasDeFormuleDefinie
        End If
    End Function

    Public Overrides Function GetRemiseVente(Optional ByVal ticket As Boolean = False) As String
        Return ""
    End Function

    Public Overrides Function GetStatusFidelite() As String
        Return ""
    End Function

    Public Overrides Function DateDepassee(ByVal dateAchat As Date) As Boolean
        Return False
    End Function

    Public Overrides Function CurrentFidelite(ByVal qte As Double, ByVal tot As Double, ByVal datePremierAchat As Date, Optional idFidel As Integer = 0) As SMSFidelExtendedData
        Return New SMSFidelExtendedData
    End Function

    Public Overrides Sub ComputeFidelite(ByVal artList As SortedList, ByVal qte As Double, ByVal tot As Double, ByVal datePremierAchat As Date)
    End Sub

    ''' <summary>
    ''' No discount is ever granted here, so cancelling or taking back a sale returns its full
    ''' amount.
    ''' </summary>
    Public Overrides Function AnnulReprise(ByVal montantVente As Double, ByVal montantRemise As Double) As Double
        Return montantVente
    End Function

#End Region

End Class
