Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slTools

''' <summary>
''' Base for the scheme panels. Every Overridable member throws a SyvozaException unless a derived
''' panel overrides it.
''' </summary>
Public Class ucBaseFidel

    ''' <summary>
    ''' The three fields below are filled by the derived ComputeFidelite and only read through the
    ''' getters.
    ''' </summary>
    Protected montantRemise As Double = 0
    ''' <summary>
    ''' Spending left over after a voucher has been earned.
    ''' </summary>
    Protected soldeApresRemise As Double = 0
    ''' <summary>
    ''' Nothing assigns this field here, so until a derived panel sets it the getter returns the
    ''' default Date value (Date.MinValue).
    ''' </summary>
    Protected dateMaxProchaineRemise As Date

#Region "Info getters"
    ''' <summary>
    ''' Returns 0 until a derived panel assigns montantRemise, because of the field initializer.
    ''' </summary>
    Public ReadOnly Property RemiseFidelite() As Double        'Le montant de la remise
        Get
            Return Me.montantRemise
        End Get
    End Property

    Public ReadOnly Property SoldeFidelite() As Double
        Get
            Return Me.soldeApresRemise
        End Get
    End Property

    ''' <summary>
    ''' Reads the same default Date as the field until a derived panel assigns it.
    ''' </summary>
    Public ReadOnly Property DateMaxRemiseFidelite As Date
        Get
            Return Me.dateMaxProchaineRemise
        End Get
    End Property
#End Region

    Public Overridable ReadOnly Property ApplyFormuleImmediatly As Boolean
        Get
            Throw New cTools.SyvozaException("Doit être implémenté dans une classe héritée")
        End Get

    End Property

    Public Overridable ReadOnly Property GenerateBon As Boolean
        Get
            Throw New cTools.SyvozaException("Doit être implémenté dans une classe héritée")
        End Get

    End Property

    Public Overridable ReadOnly Property DureeLimiteValidite As Integer
        Get
            Throw New cTools.SyvozaException("Doit être implémenté dans une classe héritée")
        End Get
    End Property

    ''' <summary>
    ''' A base ucBaseFidel instance cannot be initialized, so callers must hold a derived panel
    ''' before passing it a formule string.
    ''' </summary>
    Public Overridable Sub Initialize(ByVal formule As String)
        Throw New cTools.SyvozaException("Doit être implémenté dans une classe héritée")
    End Sub

    Public Overridable Function GetFormule() As String
        Throw New cTools.SyvozaException("Doit être implémenté dans une classe héritée")
    End Function

    ''' <summary>
    ''' The ticket flag defaults to False, so callers that omit it get the non-ticket form from
    ''' whichever override runs.
    ''' </summary>
    Public Overridable Function GetReadableFormule(Optional ByVal ticket As Boolean = False) As String
        Throw New cTools.SyvozaException("Doit être implémenté dans une classe héritée")
    End Function

    Public Overridable Function GetRemiseVente(Optional ByVal ticket As Boolean = False) As String
        Throw New cTools.SyvozaException("Doit être implémenté dans une classe héritée")
    End Function

    Public Overridable Function GetStatusFidelite() As String
        Throw New cTools.SyvozaException("Doit être implémenté dans une classe héritée")
    End Function

    Public Overridable Function DateDepassee(ByVal dateAchat As Date) As Boolean
        Throw New cTools.SyvozaException("Doit être implémenté dans une classe héritée")
    End Function

    ''' <summary>
    ''' Callers may omit idFidel, in which case the override receives 0.
    ''' </summary>
    Public Overridable Function CurrentFidelite(ByVal qte As Double, ByVal tot As Double, datePremierAchat As Date, Optional idFidel As Integer = 0) As SMSFidelExtendedData
        Throw New cTools.SyvozaException("Doit être implémenté dans une classe héritée")
    End Function

    Public Overridable Sub ComputeFidelite(ByVal artList As SortedList, ByVal qte As Double, ByVal tot As Double, ByVal datePremierAchat As Date)
        Throw New cTools.SyvozaException("Doit être implémenté dans une classe héritée")
    End Sub

    ''' <summary>
    ''' Overrides can reach the Protected ComputePourcentAnnulReprise helper below to turn a sale
    ''' and discount into a result using a rate.
    ''' </summary>
    Public Overridable Function AnnulReprise(ByVal montantVente As Double, ByVal montantRemise As Double) As Double
        Throw New cTools.SyvozaException("Doit être implémenté dans une classe héritée")
    End Function

    ''' <summary>
    ''' taux = 0 is caught first to avoid dividing by zero. Example: sale 100, discount 10, taux 0.5
    ''' gives 100 + 10 × (1 − 2) = 90 before CMoney.
    ''' </summary>
    Protected Function ComputePourcentAnnulReprise(ByVal montantVente As Double, ByVal montantRemise As Double, ByVal taux As Double) As Double
        ' Only an exact zero takes this branch, and a rate of 1 falls to the other branch, where 1
        ' − 1/1 = 0 makes the result equal to the sale amount alone.
        If taux = 0 Then
            ' The plain sum is returned without the CMoney call used in the other branch.
            Return montantVente + montantRemise
        Else
            ' A rate above 1 adds part of the discount back, and a rate below 1 takes some off.
            ' For example, a sale of 100 with a discount of 10 and a rate of 2 gives 100 + 10 ×
            ' 0.5 = 105.
            Return CV.CMoney(montantVente + montantRemise * (1 - 1 / taux))
        End If
    End Function
End Class
