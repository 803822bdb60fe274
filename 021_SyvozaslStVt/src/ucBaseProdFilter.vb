''' <summary>
''' Base user control for a product filter: it turns the filter state into a SQL condition string, a
''' barcode lookup and display texts, and raises FilterChanged or FindArt from keyboard input. Here
''' the id properties return -1 and discard assignments, and the text properties return empty
''' strings, so derived controls must override them to give Filter, HasFilter, IdArt,
''' FormatedTextResult, ShortTextResult and GetFilterHeader real values. Derived controls also share
''' the criterion list and its AND/OR mode through protected fields, and may call InitControls to
''' copy settings from another filter control.
''' </summary>
Public Class ucBaseProdFilter
    ''' <summary>
    ''' Defaults to True; the parameterless Init sets it to False, and the overridable Init stores
    ''' whatever it receives.
    ''' </summary>
    Protected onlyVisibleMod As Boolean = True
    Protected skipFillModel As Boolean
    ''' <summary>
    ''' Used by Filter only when idCrit is zero; CritArr returns this same list object, not a copy.
    ''' </summary>
    Protected critArray As New List(Of Integer)
    ''' <summary>
    ''' True joins the listed criteria as a union (any one matches); False requires every criterion
    ''' through SQL intersect.
    ''' </summary>
    Protected critOr As Boolean
    Protected supportZeroBarCode As Boolean
    ''' <summary>
    ''' Starts from the designer visibility of tbCodeBarre (see the constructor) and is then changed
    ''' only through AllowBarCode.
    ''' </summary>
    Private barCodeAllowed As Boolean
    Public Event FilterChanged As EventHandler
    Public Event FindArt As EventHandler
    <ComponentModel.Browsable(True), _
    ComponentModel.Category("Syvoza"), _
    ComponentModel.Description("Autorisation d'entrée d'un code barre.")> _
    Public Property AllowBarCode As Boolean
        Get
            ' Returns the last value set, since Control.Visible reads false while any parent is hidden.
            Return barCodeAllowed
        End Get
        Set(value As Boolean)
            ' The textbox and its label are shown or hidden together with the stored flag.
            barCodeAllowed = value
            tbCodeBarre.Visible = value
            lblCodeBarre.Visible = value
        End Set
    End Property
    <ComponentModel.Browsable(True), _
    ComponentModel.Category("Syvoza"), _
    ComponentModel.Description("Support du code barre 0")> _
    Public Property AllowZeroBarCode As Boolean
        Get
            Return supportZeroBarCode
        End Get
        Set(value As Boolean)
            supportZeroBarCode = value
        End Set
    End Property
    Private ReadOnly Property ModTextReq As String
        Get
            ' With no model chosen (idMod = 0), typed text is a prefix search, so "*" is appended
            ' for display: "ABC" gives "ABC*", and an empty text stays empty. Any nonzero idMod,
            ' including the base -1, returns the text unchanged.
            If idMod = 0 Then
                If ModText.Length <> 0 Then
                    Return ModText & "*"
                Else
                    Return ""
                End If
            Else
                Return ModText
            End If
        End Get
    End Property
    <ComponentModel.Browsable(False), _
     ComponentModel.Category("Syvoza"), _
     ComponentModel.Description("")> _
    Public Overridable ReadOnly Property ModText As String
        Get
            Return ""
        End Get
    End Property
    <ComponentModel.Browsable(False), _
     ComponentModel.Category("Syvoza"), _
     ComponentModel.Description("")> _
    Protected Overridable ReadOnly Property FournText As String
        Get
            Return ""
        End Get
    End Property
    <ComponentModel.Browsable(False), _
     ComponentModel.Category("Syvoza"), _
     ComponentModel.Description("")> _
    Protected Overridable ReadOnly Property CatText As String
        Get
            Return ""
        End Get
    End Property
    <ComponentModel.Browsable(False), _
     ComponentModel.Category("Syvoza"), _
     ComponentModel.Description("")> _
    Protected Overridable ReadOnly Property SCatText As String
        Get
            Return ""
        End Get
    End Property
    <ComponentModel.Browsable(False), _
     ComponentModel.Category("Syvoza"), _
     ComponentModel.Description("")> _
    Protected Overridable ReadOnly Property CritText As String
        Get
            Return ""
        End Get
    End Property
    <ComponentModel.Browsable(False), _
     ComponentModel.Category("Syvoza"), _
     ComponentModel.Description("")> _
    Public Overridable ReadOnly Property ObsText As String
        Get
            Return ""
        End Get
    End Property
    <ComponentModel.Browsable(False), _
     ComponentModel.Category("Syvoza"), _
     ComponentModel.Description("")> _
    Public Overridable Property idCat As Integer
        Get
            Return -1
        End Get
        Set(value As Integer)
        End Set
    End Property
    <ComponentModel.Browsable(False), _
     ComponentModel.Category("Syvoza"), _
     ComponentModel.Description("")> _
    Public Overridable Property idSCat As Integer
        Get
            Return -1
        End Get
        Set(value As Integer)
        End Set
    End Property
    <ComponentModel.Browsable(False), _
     ComponentModel.Category("Syvoza"), _
     ComponentModel.Description("")> _
    Public Overridable Property idMod As Integer
        Get
            Return -1
        End Get
        Set(value As Integer)
        End Set
    End Property
    <ComponentModel.Browsable(False), _
    ComponentModel.Category("Syvoza"), _
    ComponentModel.Description("")> _
    Public Overridable Property idCrit As Integer
        Get
            Return -1
        End Get
        Set(value As Integer)
        End Set
    End Property
    Public ReadOnly Property CritArr As List(Of Integer)
        Get
            Return critArray
        End Get
    End Property
    Public ReadOnly Property IsCritOr As Boolean
        Get
            Return critOr
        End Get
    End Property
    <ComponentModel.Browsable(False), _
    ComponentModel.Category("Syvoza"), _
    ComponentModel.Description("")> _
    Public Overridable Property idFourn As Integer
        Get
            Return -1
        End Get
        Set(value As Integer)
        End Set
    End Property
    Public Overridable Sub ForceIdFourn(value As Integer)
        ' Assigns through the overridable property, so a derived setter runs; the method itself is
        ' overridable for derived controls that need more.
        idFourn = value
    End Sub
    Public Overridable Sub ForceIdCat(value As Integer)
        idCat = value
    End Sub
    Public Overridable Sub ForceIdMod(value As Integer)
        idMod = value
    End Sub
    Public Overridable Sub ForceIdCrit(value As Integer)
        idCrit = value
    End Sub

    Public Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Syncs the flag with the designer state without calling the AllowBarCode setter, so the
        ' getter is right from the start.
        barCodeAllowed = tbCodeBarre.Visible

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    ''' <summary>
    ''' Copies the barcode options, position, size and tab order from another filter control when
    ''' one is given; the design warning label is hidden in both cases.
    ''' </summary>
    Protected Sub InitControls(baseCtrl As ucBaseProdFilter)
        If baseCtrl IsNot Nothing Then
            AllowBarCode = baseCtrl.AllowBarCode
            AllowZeroBarCode = baseCtrl.AllowZeroBarCode
            Me.Location = New Point(baseCtrl.Location.X, baseCtrl.Location.Y)
            Me.Size = New System.Drawing.Size(baseCtrl.Size.Width, baseCtrl.Size.Height)
            Me.TabIndex = baseCtrl.TabIndex
        End If
        lblDesignWarning.Visible = False
    End Sub

    ''' <summary>Lists the hidden models too.</summary>
    Public Sub Init()
        Init(False)
    End Sub

    Public Overridable Sub Init(ByVal showOnlyVisibleModels As Boolean)
        ' Only stored here; a derived control's override decides how it is used.
        onlyVisibleMod = showOnlyVisibleModels
    End Sub
    <ComponentModel.Browsable(False), _
     ComponentModel.Category("Syvoza"), _
     ComponentModel.Description("")> _
    Public ReadOnly Property HasFilter As Boolean
        Get
            ' Lengths are tested as numbers, so any nonzero length counts as a filter, and so does
            ' any nonzero id, including the base -1. FournText and CatText are not tested; their
            ' ids are.
            If ModText.Length OrElse _
                idMod <> 0 OrElse _
                idFourn <> 0 OrElse _
                idCat <> 0 OrElse _
                idCrit <> 0 OrElse _
                tbCodeBarre.Value IsNot DBNull.Value OrElse _
                CritText.Length OrElse _
                ObsText.Length Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    <ComponentModel.Browsable(False), _
     ComponentModel.Category("Syvoza"), _
     ComponentModel.Description("")> _
    Public ReadOnly Property HasFournFilter As Boolean
        Get
            Return idFourn <> 0
        End Get
    End Property
    <ComponentModel.Browsable(False), _
     ComponentModel.Category("Syvoza"), _
     ComponentModel.Description("")> _
    Public ReadOnly Property Filter As String
        Get
            Dim _ret As New Text.StringBuilder
            ' Empty before the first clause and " and " afterwards, so clauses are joined without
            ' a leading conjunction.
            Dim _and As String = ""
            ' A nonzero model id returns the id clause at once, and every other criterion is
            ' ignored.
            If idMod Then
                Return "[idMod] = " & idMod
            End If
            If ModText.Length Then
                ' Model name must start with ModText, while the observation text below may match
                ' anywhere.
                _ret.Append(slTools.cTools.PrepareSQLLikeSearch("[nomMod]", slTools.cTools.SearchMode.Beginning, ModText))
                _and = " and "
            End If
            If ObsText.Length Then
                _ret.AppendFormat("{0}{1}", _and, slTools.cTools.PrepareSQLLikeSearch("obsMod", slTools.cTools.SearchMode.Anywhere, ObsText))
                _and = " and "
            End If
            If idFourn Then
                _ret.AppendFormat("{0}[idFourn] = {1}", _and, idFourn)
                _and = " and "
            End If
            ' Sub-category takes precedence; category is used only when idSCat is zero.
            If idSCat Then
                _ret.AppendFormat("{0}[idSCat] = {1}", _and, idSCat)
                _and = " and "
            ElseIf idCat Then
                _ret.AppendFormat("{0}[idCat] = {1}", _and, idCat)
                _and = " and "
            End If
            ' A single idCrit takes precedence over the criterion list.
            If idCrit Then
                _ret.AppendFormat("{0}idMod in (select idMod from mod_crit where idCrit = {1})", _and, idCrit)
                _and = " and "
            ElseIf critArray.Count Then
                If critOr Then
                    Dim _sList As New slTools.cStringSeparator(", ")
                    For Each crit As Integer In critArray
                        _sList.AddElement(crit)
                    Next
                    ' For the list [3, 7] this gives "idMod in (select distinct idMod from
                    ' mod_crit where idCrit in (3, 7))".
                    _ret.AppendFormat("{0}idMod in (select distinct idMod from mod_crit where idCrit in ({1}))", _and, _sList.Build)
                Else
                    _ret.AppendFormat("{0}idMod in (", _and)
                    For Each crit As Integer In critArray
                        ' For [3, 7] this writes "select ... idCrit = 3 intersect select ...
                        ' idCrit = 7 intersect ", ending with one extra " intersect ".
                        _ret.AppendFormat("select idMod from mod_crit where idCrit = {0} intersect ", crit)
                    Next
                    ' " intersect " is 11 characters, so this removes the trailing one before the
                    ' closing parenthesis.
                    _ret.Length -= 11
                    _ret.Append(")")
                End If
                _and = " and "
            End If
            ' Empty string when no criterion applies.
            Return _ret.ToString
        End Get
    End Property
    ''' <summary>
    ''' Returns the article id, or a negative code: -1 when no barcode is entered, -2 when the text
    ''' is not an integer, and -3 when neither lookup finds an article.
    ''' </summary>
    Public ReadOnly Property IdArt As Int64
        Get
            If tbCodeBarre.Value Is DBNull.Value Then
                Return -1
            End If
            Dim _code As String = tbCodeBarre.Value
            If Not slTools.cTools.IsInteger(_code) Then
                Return -2
            End If
            Dim _ret As Int64
            Dim _ean As String = ""
            _ret = slCommun.Utils.GetIdArtFromCode(_code, _ean)
            If _ret = -1 Then
                ' On -1, a second lookup uses the EAN string that was handed to GetIdArtFromCode.
                _ret = Utils.GetIdArtFromCodeEAN(_ean)
                If _ret = -1 Then
                    _ret = -3
                End If
            End If
            Return _ret
        End Get
    End Property
    ''' <summary>
    ''' A barcode replaces every other criterion; otherwise the parts are listed in a fixed order.
    ''' </summary>
    Public Function FormatedTextResult() As String
        Dim _ret As String = ""
        ' Counts the parts written so far; a line break goes in before the next part whenever the
        ' count is even and nonzero, so parts go two per line.
        Dim _crit As Integer
        If tbCodeBarre.Value IsNot DBNull.Value Then
            _ret = String.Format(My.Resources.TxtFormatCodeBarre, CStr(tbCodeBarre.Value))
        ElseIf HasFilter Then
            If FournText.Length Then
                _ret = String.Format(My.Resources.TxtFormatFournisseur0, FournText)
                _crit += 1
            End If
            If CatText.Length Then
                _ret &= "  " & String.Format(My.Resources.TxtFormatCategorie0, CatText)
                _crit += 1
            End If
            If SCatText.Length Then
                ' With supplier and category already written (_crit = 2), the sub-category starts
                ' a new line.
                If _crit AndAlso _crit Mod 2 = 0 Then
                    _ret &= vbNewLine
                End If
                _ret &= "  " & String.Format(My.Resources.TxtFormatSousCat0, SCatText)
                _crit += 1
            End If
            If ModText.Length Then
                If _crit AndAlso _crit Mod 2 = 0 Then
                    _ret &= vbNewLine
                End If
                _ret &= "  " & String.Format(My.Resources.TxtFormatModele0, ModTextReq)
                _crit += 1
            End If
            If ObsText.Length Then
                If _crit AndAlso _crit Mod 2 = 0 Then
                    _ret &= vbNewLine
                End If
                _ret &= "  " & String.Format(My.Resources.Observation0, ObsText)
                _crit += 1
            End If
            If CritText.Length Then
                If _crit AndAlso _crit Mod 2 = 0 Then
                    _ret &= vbNewLine
                End If
                ' The criteria text does not raise the count, so when it is the only part no
                ' trailing line break follows.
                _ret &= "  " & String.Format(My.Resources.TxtFormatCriteres0, CritText)
            End If
        End If
        ' The barcode branch never raises the count, so a barcode summary has no trailing line
        ' break.
        If _crit Then
            _ret &= vbNewLine
        End If
        Return _ret
    End Function
    ''' <summary>
    ''' Same parts and order as FormatedTextResult, but all on one line, each after two spaces.
    ''' </summary>
    Public Function ShortTextResult() As String
        Dim _ret As String = ""
        If tbCodeBarre.Value IsNot DBNull.Value Then
            _ret = String.Format(My.Resources.TxtFormatCodeBarre, CStr(tbCodeBarre.Value))
        ElseIf HasFilter Then
            If FournText.Length Then
                _ret = String.Format(My.Resources.TxtFormatFournisseur0, FournText)
            End If
            If CatText.Length Then
                _ret &= "  " & String.Format(My.Resources.TxtFormatCategorie0, CatText)
            End If
            If SCatText.Length Then
                _ret &= "  " & String.Format(My.Resources.TxtFormatSousCat0, SCatText)
            End If
            If ModText.Length Then
                _ret &= "  " & String.Format(My.Resources.TxtFormatModele0, ModTextReq)
            End If
            If ObsText.Length Then
                _ret &= "  " & String.Format(My.Resources.Observation0, ObsText)
            End If
            If CritText.Length Then
                _ret &= "  " & String.Format(My.Resources.TxtFormatCriteres0, CritText)
            End If
        End If
        Return _ret
    End Function

    Public Function GetFilterHeader(cp As slCommun.CGridPrinter) As C1.C1Preview.RenderTable
        Dim _rt As C1.C1Preview.RenderTable
        ' The barcode goes to the print table as a number; otherwise the texts are passed, with
        ' ModTextReq so a prefix search shows its "*".
        If tbCodeBarre.Value Is DBNull.Value Then
            _rt = cp.PrepareFilterTable(FournText, CatText, SCatText, ModTextReq, CritText, ObsText)
        Else
            _rt = cp.PrepareFilterTable(CLng(tbCodeBarre.Value))
        End If
        Return _rt
    End Function

    Private Sub tbCodeBarre_KeyDown(sender As Object, e As KeyEventArgs) Handles tbCodeBarre.KeyDown
        ' Enter commits the typed text; FindArt is raised and the key consumed only when
        ' UpdateValueWithCurrentText returns True.
        If e.KeyCode = Keys.Enter Then
            If tbCodeBarre.UpdateValueWithCurrentText Then
                RaiseFindArt()
                e.Handled = True
            End If
        Else
            ' Raised on every other key, including keys that do not change the text.
            RaiseFilterChanged()
        End If
    End Sub

    Private Sub ucProdFilter_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F3 on the control asks for an article search without committing the barcode text.
        If e.KeyCode = Keys.F3 Then
            RaiseFindArt()
            e.Handled = True
        End If
    End Sub

    Protected Sub RaiseFilterChanged()
        ' Both events pass Nothing as their arguments, so handlers must not read e.
        RaiseEvent FilterChanged(Me, Nothing)
    End Sub
    Protected Sub RaiseFindArt()
        RaiseEvent FindArt(Me, Nothing)
    End Sub
End Class
