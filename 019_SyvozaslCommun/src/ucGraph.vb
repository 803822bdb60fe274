Imports C1.Win.C1Chart
Imports Syvoza.slTools

''' <summary>
''' Usercontrol affichant un graph
''' </summary>
Public Class ucGraph

#Region "Constantes"
    ''' <summary>
    ''' Also serves as a marker. When AxisY2 carries exactly this format string, SetAxesText appends
    ''' the culture's currency symbol and the tooltip formats the value with "c".
    ''' </summary>
    Private Const MONEY_FORMAT As String = "#,##0"
#End Region

#Region "::::::::::  Variables  ::::::::::"
    ''' <summary>
    ''' Single info label created by AddInfoLabels and reused for every tooltip. It must exist
    ''' before the first MouseMove.
    ''' </summary>
    Private l As C1.Win.C1Chart.Label

    ''' <summary>
    ''' Indexed by the same index as the Y values in DisplayToolTip. An entry left Nothing falls
    ''' back to the X axis value label. SetTooltipLabel replaces the whole array.
    ''' </summary>
    Private tooltipText(100) As String

    ''' <summary>
    ''' Three slots of hidden values listed under the tooltip. A slot counts as free while its title
    ''' is Nothing or empty. The default arrays hold indexes 0 to 100, and AddHiddenData replaces
    ''' them with the caller's arrays.
    ''' </summary>
    Private y1pTitle As String
    Private y1pData(100) As String

    Private y2pTitle As String
    Private y2pData(100) As String

    Private y3pTitle As String
    Private y3pData(100) As String
#End Region

#Region "::::::::::  Variables  ::::::::::"
    'Couleurs des différentes séries
    Private seriesColors() As Color = {Color.RoyalBlue, Color.DarkViolet, Color.SeaGreen}

    ''' <summary>
    ''' Index of the group 1 series whose Y value the tooltip shows.
    ''' </summary>
    Private _SerieToolTipDisplay As Integer = 0
    Public Property SerieToolTipDisplay() As Integer
        Get
            Return Me._SerieToolTipDisplay
        End Get
        Set(ByVal value As Integer)
            Me._SerieToolTipDisplay = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' AddInfoLabels and the settings below need theChart, which exists only after
    ''' InitializeComponent.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        Me.InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.AddInfoLabels()

        'Afficher ou non dialogue d'impression
        theChart.PrintDialogUsage = False

        'Positionnement automatique des libellés
        theChart.ChartLabels.AutoArrangement.Method = CType(0, AutoLabelArrangementMethodEnum)
        theChart.ChartLabels.AutoArrangement.Options = CType(145, AutoLabelArrangementOptions)

        'Masquer la série par défaut
        theChart.ChartGroups(0).Visible = False

        'Est-ce que c'est génant ?
        theChart.ChartArea.AxisY.Visible = False
        ' Series 0 of group 0 joins the legend only once data is assigned to it.
        theChart.ChartGroups(0).ChartData.SeriesList(0).LegendEntry = False

    End Sub

    Private Sub ucGraph_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

#Region "Méthodes Publiques"

    ''' <summary>
    ''' Titre du graphe
    ''' </summary>
    ''' <param name="text">Titre</param>
    Public Sub SetTitle(ByVal text As String)
        Me.theChart.Header.Text = text
    End Sub

    ''' <summary>
    ''' Titre des axes X / Y2
    ''' </summary>
    ''' <param name="xtext">Titre de l'axe des X</param>
    ''' <param name="ytext">Titre de l'axe des Y</param>
    Public Sub SetAxesText(ByVal xtext As String, ByVal ytext As String)
        Me.theChart.ChartArea.AxisX.Text = xtext
        ' The currency symbol is appended only if the money format is already set, so call
        ' SetAxisYFormat("c") before this. For example, "Total" becomes "Total (€)" under fr-FR.
        If Me.theChart.ChartArea.AxisY2.AnnoFormatString = MONEY_FORMAT Then
            Me.theChart.ChartArea.AxisY2.Text = String.Format("{0} ({1})", ytext, My.Application.Culture.NumberFormat.CurrencySymbol)
        Else
            Me.theChart.ChartArea.AxisY2.Text = ytext
        End If
    End Sub

    ''' <summary>
    ''' Titre de l'axe Y1
    ''' </summary>
    ''' <param name="ytext">Titre de l'axe Y</param>
    Public Sub SetAxeDotText(ByVal ytext As String)
        Me.theChart.ChartArea.AxisY.Visible = True
        Me.theChart.ChartArea.AxisY.Text = ytext
    End Sub

    ' Association des données pour la série spécifiée et groupe spécifié.
    Private Sub InternalSetData(ByVal xp As Object, ByVal yp As Object, ByVal serieNumber As Integer, ByVal groupNumber As Integer)
        Dim cds As ChartDataSeries = Nothing
        Dim grp As ChartGroup = Me.theChart.ChartGroups(groupNumber)
        grp.Visible = True

        ' Association des données
        If serieNumber <> 0 Then    ' Séries 2 à n
            If serieNumber = grp.ChartData.SeriesList.Count Then
                cds = grp.ChartData.SeriesList.AddNewSeries()
                cds.LineStyle.Color = seriesColors(serieNumber)
            ElseIf serieNumber < grp.ChartData.SeriesList.Count Then
                cds = grp.ChartData.SeriesList(serieNumber)
            End If
        Else                        ' Série 1
            cds = grp.ChartData.SeriesList(0)
            cds.LineStyle.Color = seriesColors(0)
        End If

        cds.LegendEntry = True
        cds.X.CopyDataIn(xp)
        cds.Y.CopyDataIn(yp)

        ' Affichage des données
        If serieNumber = 0 AndAlso groupNumber = 1 Then
            Dim ax As Axis = Me.theChart.ChartArea.AxisX
            ax.ValueLabels.Clear()
            ' Integer X arrays are annotated as plain numbers. Any other array is taken as
            ' String(), and each entry becomes the label at its position.
            If xp.GetType().Name = "Int32[]" Then
                ax.AnnoMethod = AnnotationMethodEnum.Values
            Else
                Dim i As Integer
                For i = 0 To (DirectCast(xp, String())).Length - 1
                    ax.ValueLabels.Add(i, (DirectCast(xp, String()))(i))
                Next
                ax.AnnoMethod = AnnotationMethodEnum.ValueLabels
            End If
        End If

        Me.SetAxisMin(yp, serieNumber, groupNumber)
    End Sub

    ''' <summary>
    ''' Permet d'associer les données à la série spécifiée du graphe
    ''' </summary>
    ''' <param name="xp">Valeur des X</param>
    ''' <param name="yp">Valeur des Y</param>
    ''' <param name="serieNumber">Numéro de la série</param>
    Public Sub SetData(ByVal xp() As Integer, ByVal yp() As Integer, ByVal serieNumber As Integer)
        Me.InternalSetData(xp, yp, serieNumber, 1)
    End Sub

    ''' <summary>
    ''' Pins the Y minimum at zero for series 0 unless that series holds a negative value. For
    ''' example, {3, -1, 5} keeps the automatic minimum, while {3, 1, 5} starts the axis at 0. Group
    ''' 1 sets AxisY2, and any other group sets AxisY.
    ''' </summary>
    Private Sub SetAxisMin(ByVal yp As Object, ByVal serieNumber As Integer, ByVal groupNumber As Integer)
        ' Validation du minimum par défaut
        If serieNumber = 0 Then
            Try
                ' Casting an Integer() to Double() throws, which sends integer data to the second
                ' attempt. If neither cast works, no value is checked and the minimum is still
                ' pinned.
                Dim dblyp() As Double = CType(yp, Double())
                Dim i As Integer
                For i = 0 To dblyp.Length - 1
                    If dblyp(i) < 0.0 Then Exit Sub
                Next
            Catch ex As Exception
                Try
                    Dim intyp() As Integer = CType(yp, Integer())
                    Dim i As Integer
                    For i = 0 To intyp.Length - 1
                        If intyp(i) < 0 Then Exit Sub
                    Next
                Catch ex2 As Exception
                End Try
            End Try

            If (groupNumber = 1) Then
                Me.theChart.ChartArea.AxisY2.AutoMin = False
                Me.theChart.ChartArea.AxisY2.Min = 0.0
            Else
                Me.theChart.ChartArea.AxisY.AutoMin = False
                Me.theChart.ChartArea.AxisY.Min = 0.0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Permet d'associer les données en string à la série spécifiée du graphe
    ''' </summary>
    ''' <param name="xp">Valeur des X</param>
    ''' <param name="yp">Valeur des Y</param>
    ''' <param name="serieNumber">Numéro de la série</param>
    Public Sub SetData(ByVal xp() As String, ByVal yp() As Double, ByVal serieNumber As Integer)
        Me.InternalSetData(xp, yp, serieNumber, 1)
    End Sub
    Public Sub SetData(ByVal xp() As String, ByVal yp() As Integer, ByVal serieNumber As Integer)
        Me.InternalSetData(xp, yp, serieNumber, 1)
    End Sub

    ''' <summary>
    ''' The format goes to AxisY2 and also drives the currency handling in SetAxesText and the
    ''' tooltip.
    ''' </summary>
    Public Sub SetData(ByVal xp() As String, ByVal yp() As Double, ByVal ypFormat As String, ByVal serieNumber As Integer)
        Me.InternalSetData(xp, yp, serieNumber, 1)
        Me.SetAxisYFormat(ypFormat)
    End Sub

    ''' <summary>
    ''' Permet d'associer les données (axe dots) à la série spécifiée du graphe
    ''' </summary>
    ''' <param name="xp">Valeur des X</param>
    ''' <param name="yp">Valeur des Y</param>
    ''' <param name="serieNumber">Numéro de la série</param>
    Public Sub SetDataDot(ByVal xp() As Integer, ByVal yp() As Integer, ByVal serieNumber As Integer)
        Me.InternalSetData(xp, yp, serieNumber, 0)
    End Sub

    Public Sub SetDataDot(ByVal xp() As String, ByVal yp() As Double, ByVal serieNumber As Integer)
        Me.InternalSetData(xp, yp, serieNumber, 0)
    End Sub

    Public Sub SetDataDot(ByVal xp() As String, ByVal yp() As Double, ByVal ypFormat As String, ByVal serieNumber As Integer)
        Me.InternalSetData(xp, yp, serieNumber, 0)
        Me.SetAxisYDotFormat(ypFormat)
    End Sub

    ''' <summary>
    ''' Créer la série depuis une source listable
    ''' </summary>
    ''' <param name="dataSource">Données (obligatoirement de type ITypedList)</param>
    ''' <param name="field">Colonne utilisé pour '' les ordonnées des séries</param>
    ''' <param name="serieNumber">Numéro de la série</param>
    Public Sub BindSeries(ByVal dataSource As Object, ByVal field As String, ByVal serieNumber As Integer)
        Me.InternalBindSeries(dataSource, field, serieNumber, 1, Nothing)
    End Sub

    ''' <summary>
    ''' Créer la série depuis une source listable
    ''' </summary>
    ''' <param name="dataSource">Données (obligatoirement de type ITypedList)</param>
    ''' <param name="field">Colonne utilisé pour '' les ordonnées des séries</param>
    ''' <param name="serieNumber">Numéro de la série</param>
    ''' <param name="labels">Colonne utilisée pour afficher les étiquettes de l'axe des X</param>
    Public Sub BindSeries(ByVal dataSource As Object, ByVal field As String, ByVal serieNumber As Integer, ByVal labels As String)
        Me.InternalBindSeries(dataSource, field, serieNumber, 1, labels)
    End Sub

    Public Sub BindSeriesDot(ByVal dataSource As Object, ByVal field As String, ByVal serieNumber As Integer)
        Me.InternalBindSeries(dataSource, field, serieNumber, 0, Nothing)
    End Sub

    Public Sub BindSeriesDot(ByVal dataSource As Object, ByVal field As String, ByVal serieNumber As Integer, ByVal labels As String)
        Me.InternalBindSeries(dataSource, field, serieNumber, 0, labels)
    End Sub

    ' Créer la série depuis une source listable
    Private Sub InternalBindSeries(ByVal dataSource As Object, ByVal field As String, ByVal serieNumber As Integer, ByVal groupNumber As Integer, ByVal labels As String)

        ' The source must implement both ITypedList and IList, as a DataView does. A Nothing
        ' source passes both casts and is rejected just below.
        Dim tl As System.ComponentModel.ITypedList = CType(dataSource, System.ComponentModel.ITypedList)
        Dim ds As System.Collections.IList = CType(dataSource, System.Collections.IList)
        If ds Is Nothing OrElse tl Is Nothing Then
            Throw New cTools.SyvozaException("Source de données invalide.")
        End If

        Me.theChart.ChartGroups(groupNumber).Visible = True
        Dim hasNegativeValue As Boolean

        With Me.theChart.ChartGroups(groupNumber).ChartData.SeriesList

            ' Créer la série
            While serieNumber >= .Count
                .AddNewSeries()
            End While

            ' With an empty list the group is still shown and the series created, but no points,
            ' labels or hidden values change.
            If ds.Count <> 0 Then

                ' Tableau des données
                Dim pts() As PointF = DirectCast(Array.CreateInstance(GetType(PointF), ds.Count), PointF())

                ' Propriétés
                Dim pdc As System.ComponentModel.PropertyDescriptorCollection = tl.GetItemProperties(Nothing)
                Dim pd As System.ComponentModel.PropertyDescriptor = pdc(field)
                If pd Is Nothing Then
                    Throw New cTools.SyvozaException(String.Format("Nom de champ invalide pour la série Y ({0}).", field))
                End If

                ' Remplir le tableau
                .Item(serieNumber).LegendEntry = True
                Dim i As Integer
                For i = 0 To ds.Count - 1
                    ' X is the row position, which lets the value labels added below match points
                    ' by index.
                    pts(i).X = CSng(i)
                    Try
                        ' The value is read back from its text and parsed with the current
                        ' culture. Nothing, DBNull or text that doesn't parse gives NaN instead of
                        ' stopping the bind. NaN is not below zero, so it never counts as
                        ' negative.
                        pts(i).Y = Single.Parse(pd.GetValue(ds(i)).ToString)
                        If pts(i).Y < 0.0 Then
                            hasNegativeValue = True
                        End If
                    Catch ex As Exception
                        pts(i).Y = Single.NaN
                    End Try
                Next

                ' Données
                .Item(serieNumber).PointData.CopyDataIn(pts)
                ' The legend shows the column name until SetLegendText overrides it.
                .Item(serieNumber).Label = field

                'Labels (Séries X, groupe 1)
                If serieNumber = 0 AndAlso groupNumber = 1 Then
                    ' Without a labels column, neither the X labels nor the zero minimum of AxisY2
                    ' are set.
                    If Not labels Is Nothing AndAlso labels.Length > 0 Then
                        pd = pdc(labels)
                        If pd Is Nothing Then
                            Throw New cTools.SyvozaException(String.Format("Nom de champ invalide pour la série X ({0}).", labels))
                        End If
                        With Me.theChart.ChartArea.AxisX
                            .ValueLabels.Clear()
                            For i = 0 To ds.Count - 1
                                Dim lbl As String = pd.GetValue(ds(i)).ToString
                                .ValueLabels.Add(i, lbl)
                            Next
                            .AnnoMethod = AnnotationMethodEnum.ValueLabels
                        End With
                        If Not hasNegativeValue Then
                            Me.theChart.ChartArea.AxisY2.AutoMin = False
                            Me.theChart.ChartArea.AxisY2.Min = 0.0
                        End If
                    End If

                Else    'Autres séries ou autre groupe
                    If serieNumber = 0 AndAlso groupNumber = 0 AndAlso Not hasNegativeValue Then
                        Me.theChart.ChartArea.AxisY.AutoMin = False
                        Me.theChart.ChartArea.AxisY.Min = 0.0
                    End If
                    'Sauvegarde des données cachées
                    If y1pTitle = Nothing Then
                        y1pTitle = field
                        If ds.Count > y1pData.Length Then ReDim Preserve y1pData(ds.Count - 1)
                        For i = 0 To ds.Count - 1
                            y1pData(i) = pd.GetValue(ds(i)).ToString
                        Next
                        Exit Sub
                    End If
                    If y2pTitle = Nothing Then
                        y2pTitle = field
                        If ds.Count > y2pData.Length Then ReDim Preserve y2pData(ds.Count - 1)
                        For i = 0 To ds.Count - 1
                            y2pData(i) = pd.GetValue(ds(i)).ToString
                        Next
                        Exit Sub
                    End If
                    If y3pTitle = Nothing Then
                        y3pTitle = field
                        If ds.Count > y3pData.Length Then ReDim Preserve y3pData(ds.Count - 1)
                        For i = 0 To ds.Count - 1
                            y3pData(i) = pd.GetValue(ds(i)).ToString
                        Next
                        Exit Sub
                    End If

                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Permet de définir le format de l'axe des Y
    ''' </summary>
    ''' <param name="ypFormat">Format</param>
    Public Sub SetAxisYFormat(ByVal ypFormat As String)
        Me.InternalSetAxisYFormat(ypFormat, 1)
    End Sub

    Public Sub SetAxisYDotFormat(ByVal ypFormat As String)
        Me.InternalSetAxisYFormat(ypFormat, 0)
    End Sub

    ' Permet de définir le format de l'axe des Y
    Private Sub InternalSetAxisYFormat(ByVal ypFormat As String, ByVal groupnumber As Integer)
        ' "c" is mapped to MONEY_FORMAT, so the axis shows grouped whole numbers while the tooltip
        ' shows the culture's currency. For example, 1234.5 appears as $1,234.50 under en-US.
        If ypFormat = "c" Then 'Support abandonné...
            ypFormat = ucGraph.MONEY_FORMAT
        End If
        If groupnumber = 1 Then
            Me.theChart.ChartArea.AxisY2.AnnoFormat = CType(0, FormatEnum)
            Me.theChart.ChartArea.AxisY2.AnnoFormatString = ypFormat
        Else
            Me.theChart.ChartArea.AxisY.AnnoFormat = CType(0, FormatEnum)
            Me.theChart.ChartArea.AxisY.AnnoFormatString = ypFormat
        End If
    End Sub

    ''' <summary>
    ''' Modifie la couleur de fond du titre et de la légende
    ''' </summary>
    Public Sub NoHeaderBackground()
        Me.theChart.Header.Style.BackColor = System.Drawing.Color.Transparent
        Me.theChart.Legend.Style.BackColor = System.Drawing.Color.Transparent
    End Sub

    ''' <summary>
    ''' Permet de pivoter l'axe des X
    ''' </summary>
    ''' <remarks>A partir de la version 2, l'axe est pivoté de 45 °</remarks>
    Public Sub RotateAxisX()
        Me.theChart.ChartArea.AxisX.AnnotationRotation = -45
    End Sub

    ''' <summary>
    ''' Afficher la légende
    ''' </summary>
    Public Sub ShowLegend()
        Me.theChart.Legend.Visible = True
    End Sub

    ''' <summary>
    ''' Masquer la légende
    ''' </summary>
    Public Sub HideLegend()
        Me.theChart.Legend.Visible = False
    End Sub

    ''' <summary>
    ''' Permet de spécifier les différents libellés de la légende
    ''' </summary>
    ''' <param name="legendText">Libellés à afficher</param>
    ''' <remarks>répond plus ou moins à GetSerieProperties</remarks>
    Public Sub SetLegendText(ByVal ParamArray legendText() As String)
        Me.InternalSetLegendText(1, legendText)
    End Sub

    Public Sub SetLegendDotText(ByVal ParamArray legendText() As String)
        Me.InternalSetLegendText(0, legendText)
    End Sub

    ''' <summary>
    ''' Label i goes to series i, so the series must already exist: call this after SetData or
    ''' BindSeries.
    ''' </summary>
    Private Sub InternalSetLegendText(ByVal groupNumber As Integer, ByVal ParamArray legendText() As String)
        Dim i As Integer
        For i = 0 To legendText.Length - 1
            Me.theChart.ChartGroups(groupNumber).ChartData.SeriesList(i).Label = legendText(i)
        Next
    End Sub

    ''' <summary>
    ''' The label is attached to group 1 and stays hidden until DisplayToolTip fills and shows it.
    ''' </summary>
    Private Sub AddInfoLabels()

        Me.l = Me.theChart.ChartLabels.LabelsCollection.AddNewLabel
        With Me.l
            .Visible = False
            .Name = "Info"
            .Style.Font = New System.Drawing.Font("Arial", 8)
            .Style.HorizontalAlignment = CType(1, C1.Win.C1Chart.AlignHorzEnum)
            .Style.BackColor = Color.FromKnownColor(KnownColor.Info)
            .Style.Border.BorderStyle = CType(3, BorderStyleEnum)
            .Style.Border.Color = Color.Red
            .Style.Border.Thickness = 1
            .AttachMethod = CType(0, AttachMethodEnum)
            .AttachMethodData.GroupIndex = 1
            .AttachMethodData.X = 0.0
            .AttachMethodData.Y = 0.0
            .Compass = CType(3, LabelCompassEnum)
        End With
    End Sub

    ''' <summary>
    ''' Tooltip à afficher
    ''' </summary>
    ''' <param name="xpText">Tooltip</param>
    Public Sub SetTooltipLabel(ByVal xpText() As String)
        ' An index past this array's end makes the tooltip show the error text.
        Me.tooltipText = xpText
    End Sub

    ''' <summary>
    ''' Rajout d'une donnée masquée
    ''' </summary>
    ''' <param name="title">Nom de la donnée</param>
    ''' <param name="y1p">Données</param>
    ''' <remarks>Au maximum 3 données</remarks>
    Public Sub AddHiddenData(ByVal title As String, ByVal y1p() As String)
        ' Each overload overwrites slots from the first one up and leaves the rest as they were.
        ' With one array, slots 2 and 3 keep their earlier values.
        Me.y1pTitle = title
        Me.y1pData = y1p
    End Sub

    Public Sub AddHiddenData(ByVal title1 As String, ByVal y1p() As String, ByVal title2 As String, ByVal y2p() As String)
        Me.y1pTitle = title1
        Me.y1pData = y1p
        Me.y2pTitle = title2
        Me.y2pData = y2p
    End Sub

    Public Sub AddHiddenData(ByVal title1 As String, ByVal y1p() As String, ByVal title2 As String, ByVal y2p() As String, ByVal title3 As String, ByVal y3p() As String)
        Me.y1pTitle = title1
        Me.y1pData = y1p
        Me.y2pTitle = title2
        Me.y2pData = y2p
        Me.y3pTitle = title3
        Me.y3pData = y3p
    End Sub

#End Region

    Private Sub DisplayToolTip(ByVal x As Integer, ByVal y As Integer)
        Me.DisplayToolTip(x, y, 0)
    End Sub

    ''' <summary>
    ''' Takes the index found under the cursor and reads the X label, the Y value of series
    ''' serieNumber and the hidden values at that same index. Any exception, such as that index
    ''' falling past one of the arrays, replaces the text with TxtErreur. The label is shown either
    ''' way.
    ''' </summary>
    Private Sub DisplayToolTip(ByVal x As Integer, ByVal y As Integer, ByVal serieNumber As Integer)

        ' Position de la souris
        Dim groupIndex As Integer = 0
        Dim seriesIndex As Integer = 0
        Dim pointIndex As Integer = -1

        Try
            With Me.theChart.ChartGroups(1)
                .CoordToDataIndex(x, y, CType(0, CoordinateFocusEnum), groupIndex, seriesIndex, pointIndex)
                With .ChartData.SeriesList.Item(serieNumber)
                    If groupIndex >= 0 And seriesIndex >= 0 Then
                        If Me.tooltipText(seriesIndex) Is Nothing Then
                            Me.l.Text = Me.theChart.ChartArea.AxisX.Text & ": " & Me.theChart.ChartArea.AxisX.ValueLabels(seriesIndex).Text & vbCrLf
                        Else
                            Me.l.Text = Me.tooltipText(seriesIndex) & vbCrLf
                        End If
                        ' Other formats are spliced into the placeholder. For example, "0.0" gives
                        ' "{0:0.0}", and 3.14 displays as 3.1.
                        If Me.theChart.ChartArea.AxisY2.AnnoFormatString = ucGraph.MONEY_FORMAT Then
                            'Exception pour cet exotique d'euro (clin d'oeil)
                            Me.l.Text &= Me.theChart.ChartArea.AxisY2.Text & String.Format(": {0:c}", .Y(seriesIndex))
                        Else
                            Me.l.Text &= Me.theChart.ChartArea.AxisY2.Text & String.Format(": {0:" & Me.theChart.ChartArea.AxisY2.AnnoFormatString & "}", .Y(seriesIndex))
                        End If

                        ' Données masquées
                        If Me.y1pData(seriesIndex) IsNot Nothing Then
                            Me.l.Text &= vbCrLf & Me.y1pTitle & ": " & Me.y1pData(seriesIndex)
                        End If
                        If Me.y2pData(seriesIndex) IsNot Nothing Then
                            Me.l.Text &= vbCrLf & Me.y2pTitle & ": " & Me.y2pData(seriesIndex)
                        End If
                        If Me.y3pData(seriesIndex) IsNot Nothing Then
                            Me.l.Text &= vbCrLf & Me.y3pTitle & ": " & Me.y3pData(seriesIndex)
                        End If
                    End If
                End With
            End With

        Catch ex As Exception
            Me.l.Text = My.Resources.TxtErreur
        End Try

        ' Affichage
        Me.l.Visible = True
    End Sub

    ''' <summary>
    ''' Retourne le titre du graphe
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Utile pour la sauvegarde des informations</remarks>
    Public Function GetTitle() As String
        Return Me.theChart.Header.Text
    End Function

    ''' <summary>
    ''' Retourne un lien vers l'objet C1Chart
    ''' </summary>
    ''' <remarks>Pour les manipulations de bas niveau</remarks>
    Public Function GetChart() As C1.Win.C1Chart.C1Chart
        Return Me.theChart
    End Function

#Region "Interception des évènements pour l'affichage des ToolTip"
    'Toutes les fonctions affichant les différents éléments sont envoyés à DisplayToolTip
    'Les seuls évènements provoquant un Toolltip sont : Chart1_MouseMove
    Private Sub Chart1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles theChart.MouseMove
        ' Outside the region tested here the label is hidden, so it doesn't linger once the
        ' pointer leaves that region.
        If Me.theChart.ChartGroups(1) Is Nothing OrElse Me.theChart.ChartRegionFromCoord(e.X, e.Y) <> CType(9, ChartRegionEnum) Then
            Me.l.Visible = False
            Exit Sub
        End If
        ' SerieToolTipDisplay chooses which group 1 series supplies the value.
        Me.DisplayToolTip(e.X, e.Y, Me.SerieToolTipDisplay)
    End Sub

    Private Sub ucGraph_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles theChart.KeyDown
    End Sub
#End Region
End Class
