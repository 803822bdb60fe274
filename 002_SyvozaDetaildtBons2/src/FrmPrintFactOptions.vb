Imports Syvoza.slBase

''' <summary>
''' Print options of an invoice: the layout of its lines (by delivery note, by model or by
''' article), the observations of the models and of the delivery notes, weights, VAT breakdown,
''' no title, number of copies. The choices are kept between sessions (dialog options), so that
''' e-mail and PDF reuse them without the dialog (ForceLoadOptions).
''' </summary>
Public Class FrmPrintFactOptions
    Inherits frmBaseDlg

    ''' <summary>
    ''' CancelPrint = 0 also means "no choice": ShowDialog ignores it as a wanted layout, and
    ''' ReadOptions ignores a saved 0. BL, Model and Article take 1, 2 and 3, and these numbers are
    ''' what gets saved.
    ''' </summary>
    Public Enum PrintFactOption
        CancelPrint = 0
        BL
        Model
        Article
    End Enum

    Private WithEvents gbType As New GroupBox With {.Text = "Présentation des lignes", .Location = New Point(12, 12), .Size = New Size(300, 100)}
    Private WithEvents rbBL As New RadioButton With {.Text = "Par bon de livraison", .Location = New Point(12, 20), .AutoSize = True, .Name = "rbBL"}
    ''' <summary>
    ''' Checked by default, matching the default Result of Model.
    ''' </summary>
    Private WithEvents rbModel As New RadioButton With {.Text = "Par modèle", .Location = New Point(12, 44), .AutoSize = True, .Name = "rbModel", .Checked = True}
    Private WithEvents rbArticle As New RadioButton With {.Text = "Par article", .Location = New Point(12, 68), .AutoSize = True, .Name = "rbArticle"}
    Private WithEvents chkObsModeles As New CheckBox With {.Text = "Imprimer les observations des modèles", .Location = New Point(12, 120), .AutoSize = True, .Name = "chkObsModeles"}
    Private WithEvents chkObsBL As New CheckBox With {.Text = "Imprimer les observations des bons", .Location = New Point(12, 144), .AutoSize = True, .Name = "chkObsBL"}
    Private WithEvents chkPoids As New CheckBox With {.Text = "Imprimer les poids", .Location = New Point(12, 168), .AutoSize = True, .Name = "chkPoids"}
    Private WithEvents chkTVA As New CheckBox With {.Text = "Imprimer le détail de la TVA", .Location = New Point(12, 192), .AutoSize = True, .Name = "chkTVA", .Checked = True}
    Private WithEvents chkNoTitle As New CheckBox With {.Text = "Ne pas imprimer le titre", .Location = New Point(12, 216), .AutoSize = True, .Name = "chkNoTitle"}
    Private WithEvents lblNbr As New Label With {.Text = "Nombre d'exemplaires :", .Location = New Point(12, 246), .AutoSize = True}
    ''' <summary>
    ''' The number of copies is kept between 1 and 10.
    ''' </summary>
    Private WithEvents nudNbr As New NumericUpDown With {.Location = New Point(160, 244), .Size = New Size(50, 20), .Minimum = 1, .Maximum = 10, .Value = 1, .Name = "nudNbr"}
    Private WithEvents btOK As New Button With {.Text = "OK", .Location = New Point(156, 280), .Size = New Size(75, 25), .DialogResult = DialogResult.OK}
    Private WithEvents btCancel As New Button With {.Text = "Annuler", .Location = New Point(237, 280), .Size = New Size(75, 25), .DialogResult = DialogResult.Cancel}

    ''' <summary>
    ''' Set by any of the four property setters and never reset. While it is set, ShowDialog puts
    ''' the caller's checkbox values back over the saved ones.
    ''' </summary>
    Private _optionsGiven As Boolean

    ''' <summary>
    ''' After ShowDialog this holds the chosen layout on OK, or CancelPrint otherwise.
    ''' </summary>
    Public Property Result As PrintFactOption = PrintFactOption.Model

    Public Property PrintObservationsModeles As Boolean
        Get
            Return chkObsModeles.Checked
        End Get
        Set(value As Boolean)
            chkObsModeles.Checked = value
            _optionsGiven = True
        End Set
    End Property

    Public Property PrintObservationsBL As Boolean
        Get
            Return chkObsBL.Checked
        End Get
        Set(value As Boolean)
            chkObsBL.Checked = value
            _optionsGiven = True
        End Set
    End Property

    Public Property PrintPoids As Boolean
        Get
            Return chkPoids.Checked
        End Get
        Set(value As Boolean)
            chkPoids.Checked = value
            _optionsGiven = True
        End Set
    End Property

    Public Property PrintTVA As Boolean
        Get
            Return chkTVA.Checked
        End Get
        Set(value As Boolean)
            chkTVA.Checked = value
            _optionsGiven = True
        End Set
    End Property

    ''' <summary>
    ''' Read-only: it comes only from the saved options or from the user.
    ''' </summary>
    Public ReadOnly Property NoTitle As Boolean
        Get
            Return chkNoTitle.Checked
        End Get
    End Property

    Public ReadOnly Property NbrPrint As Integer
        Get
            Return CInt(nudNbr.Value)
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        Me.Text = "Options d'impression de la facture"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(324, 317)
        gbType.Controls.AddRange({rbBL, rbModel, rbArticle})
        Me.Controls.AddRange({gbType, chkObsModeles, chkObsBL, chkPoids, chkTVA, chkNoTitle, lblNbr, nudNbr, btOK, btCancel})
        Me.AcceptButton = btOK
        Me.CancelButton = btCancel
    End Sub

    ''' <summary>Loads the saved choices without showing the dialog.</summary>
    Public Sub ForceLoadOptions()
        ' Unlike ShowDialog, this does not restore values the caller set through the properties.
        ' The saved ones replace them, and a saved non-zero layout replaces Result.
        ReadOptions()
    End Sub

    ''' <summary>chooseLayout: the line layout can be chosen (invoices made of delivery notes).</summary>
    Public Overloads Function ShowDialog(ByVal chooseLayout As Boolean) As DialogResult
        ' Captured before ReadOptions, which may overwrite Result.
        Dim wanted = Result
        ' The caller's choices win over the saved ones.
        Dim given = {chkObsModeles.Checked, chkObsBL.Checked, chkPoids.Checked, chkTVA.Checked}
        ReadOptions()
        If _optionsGiven Then
            chkObsModeles.Checked = given(0) : chkObsBL.Checked = given(1) : chkPoids.Checked = given(2) : chkTVA.Checked = given(3)
        End If
        ' Result starts at Model, so wanted is Model unless Result was CancelPrint, for example
        ' after a cancelled showing. Only in that case does the saved layout stay. With a saved
        ' "3" and an untouched Result, Model is still shown.
        If wanted <> PrintFactOption.CancelPrint Then Result = wanted
        rbBL.Checked = (Result = PrintFactOption.BL)
        rbModel.Checked = (Result = PrintFactOption.Model)
        rbArticle.Checked = (Result = PrintFactOption.Article)
        ' With the group disabled, the radio buttons still follow Result, so OK returns that same
        ' layout.
        gbType.Enabled = chooseLayout
        Dim res = MyBase.ShowDialog()
        If res = DialogResult.OK Then
            ' BL first, then Article; anything else counts as Model.
            Result = If(rbBL.Checked, PrintFactOption.BL, If(rbArticle.Checked, PrintFactOption.Article, PrintFactOption.Model))
            ' Saved only on OK. A cancel keeps the previous saved choices.
            WriteOptions()
        Else
            Result = PrintFactOption.CancelPrint
        End If
        Return res
    End Function

    Private Sub ReadOptions()
        ' With no options manager, nothing is loaded and every control keeps its current value.
        If defs.gDialogOptMgr Is Nothing Then Exit Sub
        ' NoTitle is saved and loaded too, though it has no property setter.
        For Each chk In {chkObsModeles, chkObsBL, chkPoids, chkTVA, chkNoTitle}
            defs.gDialogOptMgr.GetOption(Me, chk, chk.Checked)
        Next
        Dim opt = defs.gDialogOptMgr.GetOption(Me, "result", CStr(CInt(PrintFactOption.Model)))
        ' A text that is not numeric, or that is 0, keeps the current Result. For example, "3"
        ' gives Article.
        If IsNumeric(opt) AndAlso CInt(opt) <> 0 Then Result = CType(CInt(opt), PrintFactOption)
    End Sub

    Private Sub WriteOptions()
        If defs.gDialogOptMgr Is Nothing Then Exit Sub
        For Each chk In {chkObsModeles, chkObsBL, chkPoids, chkTVA, chkNoTitle}
            defs.gDialogOptMgr.SetOption(Me, chk)
        Next
        ' Stored as its number in text form, for example "1" for BL.
        defs.gDialogOptMgr.SetOption(Me, "result", CStr(CInt(Result)))
    End Sub
End Class
