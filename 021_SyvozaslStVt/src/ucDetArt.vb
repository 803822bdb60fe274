' Shows a model's descriptive fields and one article's attributes in labels, and copies each model
' label's text into its tooltip. SetModelData selects the model by writing its id into the shared
' slCommun.defs.gModInfo object, then reads the model fields back from it, so other code using
' that object sees the change. The RefreshInfo overloads fill the article labels, either from a
' data row or from plain strings. CleanInfo blanks those labels, and the Fixe methods recolor the
' color and length labels. Observation exposes the observation text set by the last SetModelData
' call.
Imports Syvoza.slCommun

''' <summary>
''' User control that display information of an Article.
''' </summary>
Public Class ucDetArt
    ''' <summary>
    ''' Id of the selected Model.
    ''' </summary>
    Protected idMod As Integer
    ''' <summary>
    ''' Observation of the Article.
    ''' </summary>
    Public ReadOnly Property Observation() As String
        Get
            ' Before the first SetModelData call, this returns the label's initial text.
            Return lblObs.Text
        End Get
    End Property
    Private Sub ucDetArt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The DesignMode check keeps the designer from calling into slCommun while the control is
        ' hosted at design time.
        If Not Me.DesignMode Then
            If Not slCommun.Utils.CanShowFourn() Then
                Me.lblFourn.Visible = False
                Me.lblFournText.Visible = False
            End If
        End If
    End Sub
    Public Overridable Function SetModelData(ByVal idMod As Integer) As String
        Me.idMod = idMod
        ' The model is set on the shared gModInfo before its Model* properties are read below, and
        ' it stays set there after this method returns.
        slCommun.defs.gModInfo.Model = idMod
        Me.lblFourn.Text = slCommun.defs.gModInfo.ModelFourn
        Me.lblMod.Text = slCommun.defs.gModInfo.ModelName
        Me.lblCateg.Text = slCommun.defs.gModInfo.ModelCat
        Me.lblSCat.Text = slCommun.defs.gModInfo.ModelSCat
        Me.lblObs.Text = slCommun.defs.gModInfo.ModelObs
        Me.tt.SetToolTip(Me.lblFourn, Me.lblFourn.Text)
        Me.tt.SetToolTip(Me.lblMod, Me.lblMod.Text)
        Me.tt.SetToolTip(Me.lblCateg, Me.lblCateg.Text)
        Me.tt.SetToolTip(Me.lblSCat, Me.lblSCat.Text)
        Me.tt.SetToolTip(Me.lblObs, Me.lblObs.Text)
        lblCrit.Text = slCommun.Utils.GetModCrit(idMod)
        tt.SetToolTip(lblCrit, lblCrit.Text)
        ' Returns the model name just placed in lblMod.
        Return lblMod.Text
    End Function
    ''' <summary>
    ''' Defines a new Article and display his information.
    ''' </summary>
    ''' <param name="row">Data of the Article.</param>
    Public Overridable Sub RefreshInfo(ByVal row As C1.Data.C1DataRow)
        Me.lblTaille.Text = row("taille")
        Me.lblCoul.Text = row("couleur")
        If row("CodeB_EAN") Is DBNull.Value Then
            lblEAN.Text = ""
        Else
            lblEAN.Text = row("CodeB_EAN")
        End If
        ' A null length hides both the value and its caption. A non-null length shows them again,
        ' so visibility is restored when the next article has a length.
        If row("longueur") Is DBNull.Value Then
            Me.lblLongText.Visible = False
            Me.lblLong.Visible = False
        Else
            Me.lblLong.Text = row("longueur")
            Me.lblLong.Visible = True
            Me.lblLongText.Visible = True
        End If

        Dim idArt As Long = row("idArt")
        ' A negative idArt is shown in red as its positive value, with the TxtReferenceSuprimee
        ' tooltip; for example, -1234 displays 1234. The else branch resets the black color and
        ' the tooltip left by a previous negative id.
        If idArt < 0 Then
            Me.lblCodeB.ForeColor = Color.Red
            Me.lblCodeB.Text = -idArt
            Me.tt.SetToolTip(Me.lblCodeB, My.Resources.TxtReferenceSuprimee)
        Else
            Me.lblCodeB.ForeColor = Color.Black
            Me.lblCodeB.Text = idArt
            Me.tt.SetToolTip(Me.lblCodeB, Nothing)
        End If
    End Sub
    ''' <summary>
    ''' Set the information of an Article.
    ''' </summary>
    ''' <param name="coul">Color of the Article.</param>
    ''' <param name="tail">Size of the Article.</param>
    ''' <param name="longu">Length of the Article.</param>
    ''' <param name="codeB">Cod of the Article.</param>
    ''' <param name="ean">Ean of the Article.</param>
    Public Sub RefreshInfo(ByVal coul As String, ByVal tail As String, ByVal longu As String, Optional ByVal codeB As String = Nothing, Optional ByVal ean As String = Nothing)

        Me.lblTaille.Text = tail

        ' A Nothing coul leaves the current color text unchanged, while a Nothing codeB or ean
        ' clears its label.
        If coul IsNot Nothing Then Me.lblCoul.Text = coul

        Me.lblLong.Text = longu

        If codeB Is Nothing Then
            Me.lblCodeB.Text = ""
        Else
            Me.lblCodeB.Text = codeB
        End If
        If ean Is Nothing Then
            Me.lblEAN.Text = ""
        Else
            Me.lblEAN.Text = ean
        End If
    End Sub

    Public Sub CleanInfo()
        Me.lblCodeB.Text = ""
        Me.lblTaille.Text = ""
        Me.lblCoul.Text = ""
        Me.lblLong.Text = ""

        Me.lblEAN.Text = ""
    End Sub

    ''' <summary>
    ''' The code label is always cleared, plus only the field named by type. Any other CTLDataType
    ''' value clears just the code.
    ''' </summary>
    Public Sub CleanInfo(ByVal type As CTLDataType)
        Me.lblCodeB.Text = ""
        Select Case type
            Case CTLDataType.Couleur
                Me.lblCoul.Text = ""
            Case CTLDataType.Longueur
                Me.lblLong.Text = ""
            Case CTLDataType.Taille
                Me.lblTaille.Text = ""
        End Select
    End Sub

    ''' <summary>
    ''' True paints color and length brown; False restores the default foreground color on both.
    ''' </summary>
    Public Sub FixeCoulLong(ByVal fix As Boolean)
        If fix Then
            Me.lblCoul.ForeColor = Color.Brown
            Me.lblLong.ForeColor = Color.Brown
        Else
            Me.lblCoul.ForeColor = Control.DefaultForeColor
            Me.lblLong.ForeColor = Control.DefaultForeColor
        End If
    End Sub

    ''' <summary>
    ''' Only the color label turns brown. FixeCoulLong(False) is what resets it.
    ''' </summary>
    Public Sub FixeCoul()
        Me.lblCoul.ForeColor = Color.Brown
    End Sub
End Class
