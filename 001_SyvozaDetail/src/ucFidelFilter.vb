' Base user control that ties a checkbox to one SQL filter condition. Checking the box calls
' EnterValues, which a derived control overrides to ask for values. If EnterValues returns False,
' the box is unchecked again, so HasFilter stays False. GetFilter, also overridden, builds the
' condition from SQLFieldName. The base versions of both methods throw, so the control only works
' through a subclass, which may use the optional callback to validate entries.
Imports Syvoza.slTools

Public Class ucFidelFilter
    Public Event CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
    Dim _displayText As String
    Dim _SQLFieldName As String
    Dim _ValidationMessage As String
    Dim _FidelFilterValueCheckCallback As defs.FidelFilterValueCheck

    <ComponentModel.Browsable(True), _
    ComponentModel.Category("Syvoza"), _
    ComponentModel.Description("Texte initial à afficher")> _
    Public Property DisplayText As String
        Get
            Return _displayText
        End Get
        Set(ByVal value As String)
            _displayText = value
            ' The caption starts as DisplayText, but a derived control may replace it after values
            ' are entered.
            chkItem.Text = value
        End Set
    End Property

    <ComponentModel.Browsable(True), _
    ComponentModel.Category("Syvoza"), _
    ComponentModel.Description("Champ SQL à filtrer")> _
    Public Property SQLFieldName As String
        Get
            Return _SQLFieldName
        End Get
        Set(ByVal value As String)
            _SQLFieldName = value
        End Set
    End Property

    <ComponentModel.Browsable(True), _
    ComponentModel.Category("Syvoza"), _
    ComponentModel.Description("Message pour la validation des données")> _
    Public Property ValidationMessage As String
        Get
            Return _ValidationMessage
        End Get
        Set(ByVal value As String)
            _ValidationMessage = value
        End Set
    End Property

    Public ReadOnly Property HasFilter As Boolean
        Get
            ' Entry that fails or is cancelled unchecks the box, so a True result means the last
            ' check had values accepted.
            Return chkItem.Checked
        End Get
    End Property

    Public Overridable Function GetFilter() As String
        Throw New cTools.SyvozaException("La fonction GetFilter doit être implémentée dans les classes dérivées de ucFidelFilter")
    End Function

    Protected Overridable Function EnterValues() As Boolean
        Throw New cTools.SyvozaException("La fonction EnterValues doit être implémentée dans les classes dérivées de ucFidelFilter")
    End Function

    Public Property FidelFilterValueCheckCallback As defs.FidelFilterValueCheck
        Get
            Return _FidelFilterValueCheckCallback
        End Get
        Set(ByVal value As defs.FidelFilterValueCheck)
            _FidelFilterValueCheckCallback = value
        End Set
    End Property

    Private Sub chkItem_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkItem.CheckedChanged
        ' Listeners are notified before the values are entered, with the box already in its new
        ' state.
        RaiseEvent CheckedChanged(Me, Nothing)
        If chkItem.Checked AndAlso (Not EnterValues()) Then
            ' Unchecking here runs this handler again and raises CheckedChanged a second time, but
            ' EnterValues is skipped because the box is now unchecked.
            chkItem.Checked = False
        End If
    End Sub

End Class
