Public Class cTextBoxMoneyPositif

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's own parameterless constructor, so the defaults are set
        ' before the control is added to the container.
        MyClass.New()

        If (container IsNot Nothing) Then
            container.Add(Me)
        End If
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.InitProperties()
    End Sub

    'Initialisation de quelques propriétés par défaut
    Private Sub InitProperties()
        ' A value outside the allowed interval is rejected and the field goes back to its value
        ' before the edit.
        ErrorInfo.ErrorAction = C1.Win.C1Input.ErrorActionEnum.RevertEditing
        ErrorInfo.ErrorMessage = My.Resources.ErrorLeMontantDoitEtrePositif
        ErrorInfo.ErrorMessageCaption = My.Resources.TxtErreurDeSaisie
        ErrorInfo.ValueOnError = 0@
        FormatType = C1.Win.C1Input.FormatTypeEnum.Numeric
        Location = New System.Drawing.Point(224, 56)
        ' Lower bound 0 inclusive and no upper bound, so 0 is accepted and any negative amount is
        ' refused.
        PostValidation.Intervals.AddRange(New C1.Win.C1Input.ValueInterval() {New C1.Win.C1Input.ValueInterval(0, Nothing, True, True)})
        Size = New System.Drawing.Size(80, 20)
        Tag = Nothing
        ' A partir de la version 5.0, l'objet C1NumericEdit possède un bouton drop-down natif du Framework 2.0
        ' De ce fait, nous affichons pas les boutons de C1NumericEdit. Si l'on souhaite les afficher, indiquer à VisibleButtons la valeur  DropDownControlButtonFlags.DropDownCalendar.
        Me.Value = 0
        Me.VisibleButtons = C1.Win.C1Input.DropDownControlButtonFlags.None
    End Sub

    ''' <summary>
    ''' Montant forcément positif
    ''' </summary>
    Public Property Value() As Double
        Get
            ' The field must hold a number here, because an empty (DBNull) value cannot be cast to
            ' Double.
            Return CType(MyBase.Value, Double)
        End Get
        Set(ByVal Valu As Double)
            MyBase.Value = Valu
        End Set
    End Property

    ''' <summary>
    ''' Same underlying value as Value, typed Decimal.
    ''' </summary>
    Public Property ValueDec() As Decimal
        Get
            Return CType(MyBase.Value, Decimal)
        End Get
        Set(ByVal Valu As Decimal)
            MyBase.Value = Valu
        End Set
    End Property
End Class
