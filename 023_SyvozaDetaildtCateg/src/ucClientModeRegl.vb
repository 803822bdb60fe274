' Wraps a customer payment-mode picker: a combo bound to the ModeReglClients table plus numeric
' fields for a day count and a day of month. ModeRegl packs these into an "id|days|day" string and
' unpacks it, caching the day values that DateRegl uses to compute a due date. Call InitData
' before setting ModeRegl, since it loads the combo and the fallback mode.
Imports System.Linq
Imports C1.Win.C1Ribbon
Imports System.ComponentModel
Imports Syvoza.slConnect.defs
Imports Syvoza.Detail.dtCateg.ECateg
Imports Syvoza.slCommun

Public Class ucClientModeRegl    
    Dim defaultMode As Integer
    Dim db As New dcCategDataContext(gDBConfigMgr.cxString)

#Region "Props"
    ''' <summary>
    ''' _nbr and _num hold the day count and day of month parsed by the ModeRegl setter; DateRegl
    ''' reads them, not the controls.
    ''' </summary>
    Dim _nbr, _num As Integer


    Public Sub InitData()
        defaultMode = Utils.GetDefaultModeReglClient
        cbModeRegl.DisplayMember = "nom"
        cbModeRegl.ValueMember = "id"
        cbModeRegl.DataSource = db.ModeReglClients.GetNewBindingList
    End Sub

    <Description("Mode de reglement codé"), Browsable(True), Category("Syvoza")> _
    Public Property [ModeRegl]() As String
        Get
            Return String.Format("{0}|{1}|{2}", CInt(cbModeRegl.SelectedValue), tbNbrJours.Value, tbNumJour.Value)
        End Get
        Set(ByVal value As String)
            If IsNothing(value) Then value = ""
            _modeReglStr = Nothing
            Dim ar() As String = value.Split("|"c)
            ' A value without exactly three parts or with an empty id, Nothing included, resets to
            ' the default mode and zero days.
            If ar.Length <> 3 OrElse ar(0).Length = 0 Then
                cbModeRegl.SelectedValue = defaultMode
                tbNbrJours.Value = 0
                tbNumJour.Value = 0
                _nbr = 0
                _num = 0
            Else
                If cbModeRegl.Items.Count > 0 Then
                    cbModeRegl.SelectedValue = CInt(ar(0))
                Else
                    ' With an unloaded combo the name is read from the database so ModeReglStr can
                    ' still answer; the name Aucun leaves it Nothing.
                    Dim mode = db.ModeReglClients.FirstOrDefault(Function(x) x.id = CInt(ar(0)))
                    If Not IsNothing(mode) Then
                        If mode.nom <> "Aucun" Then _modeReglStr = mode.nom
                    End If
                End If
                ' Parsing stops at the first bad part, and fields not yet reached keep their
                ' earlier values.
                Try
                    _nbr = CInt(ar(1))
                    tbNbrJours.Value = _nbr
                    _num = CInt(ar(2))
                    tbNumJour.Value = _num
                Catch ex As Exception

                End Try

            End If
        End Set
    End Property


    ''' <summary>
    ''' Adds _nbr days, then moves to day _num: in the same month if it comes after that day, else
    ''' in the next month, clamped to the month's length. Example: 20 January plus 30 days is 19
    ''' February; _num 10 gives 10 March, _num 31 gives the last day of February.
    ''' </summary>
    Public Function DateRegl(ByVal dateFact As Date) As Date
        Dim df As Date
        Dim dl As Date = dateFact.AddDays(_nbr)

        Dim dmax As Integer
        Select Case _num
            Case 0
                df = dl
            Case Is > dl.Day
                dmax = Date.DaysInMonth(dl.Year, dl.Month)
                If dmax >= _num Then df = New Date(dl.Year, dl.Month, _num) Else df = New Date(dl.Year, dl.Month, dmax)
            Case Is < dl.Day
                dl = dl.AddMonths(1)
                dmax = Date.DaysInMonth(dl.Year, dl.Month)
                If dmax >= _num Then df = New Date(dl.Year, dl.Month, _num) Else df = New Date(dl.Year, dl.Month, dmax)
            Case dl.Day
                df = dl
        End Select
        Return df
    End Function

    Dim _modeReglStr As String = Nothing
    Public ReadOnly Property [ModeReglStr]() As String
        Get
            If cbModeRegl.Items.Count > 0 Then Return cbModeRegl.Text Else Return _modeReglStr
        End Get

    End Property
#End Region


    Private Sub AddRegl()
        Dim str As String = Syvoza.slCommun.Utils.GetInputCheck(My.Resources.TxtNomDuModeDeReglement, 25, _
                                                (From m In db.ModeReglClients Select m.nom.ToLower).ToList)
        If Not IsNothing(str) Then
            Dim nc As New ModeReglClient With {.nom = str}
            db.ModeReglClients.InsertOnSubmit(nc)
            db.SubmitChanges()
            ' Rebinding makes the new mode appear; selecting nc.id relies on SubmitChanges having
            ' written the new id back.
            cbModeRegl.DataSource = db.ModeReglClients.GetNewBindingList
            cbModeRegl.SelectedValue = nc.id
        End If
    End Sub

#Region "events"
    ''' <summary>
    ''' Raised with the changed control as sender.
    ''' </summary>
    Public Event ModeReglChanged As EventHandler(Of EventArgs)
    Private Sub tbNbrJours_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNbrJours.ValueChanged
        RaiseEvent ModeReglChanged(sender, e)
    End Sub

    Private Sub tbNumJour_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbNumJour.ValueChanged
        RaiseEvent ModeReglChanged(sender, e)
    End Sub


    Private Sub cbModeRegl_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbModeRegl.SelectedIndexChanged
        RaiseEvent ModeReglChanged(sender, e)
    End Sub

#End Region


    Private Sub btAddRegl_Click(sender As System.Object, e As System.EventArgs) Handles btAddRegl.Click
        AddRegl()
    End Sub


End Class
