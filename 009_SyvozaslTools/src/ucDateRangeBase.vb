Imports System.ComponentModel

''' <summary>
''' Base of the period selector: a title and the start and end dates. Derived controls add
''' keyboard shortcuts (ProcessKey) and store the period.
''' </summary>
Public Class ucDateRangeBase
    Inherits UserControl

    Protected WithEvents lblPeriode As Label
    Protected WithEvents dtpStart As DateTimePicker
    Protected WithEvents dtpEnd As DateTimePicker
    Protected err As ErrorProvider
    Protected tt As ToolTip

    Private baseComponents As IContainer
    Private initializing As Boolean
    Private _isValid As Boolean = True

    ''' <summary>
    ''' Raised when the start or end date changes.
    ''' </summary>
    Public Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        baseComponents = New Container
        err = New ErrorProvider(baseComponents)
        err.ContainerControl = Me
        tt = New ToolTip(baseComponents)
        lblPeriode = New Label With {.Name = "lblPeriode", .Text = "Période", .Location = New Point(0, 0), .Size = New Size(125, 16), .ForeColor = Color.Blue, .TabIndex = 0, .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
        dtpStart = New DateTimePicker With {.Name = "dtpStart", .Format = DateTimePickerFormat.Short, .Location = New Point(0, 18), .Size = New Size(110, 20), .TabIndex = 1, .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
        dtpEnd = New DateTimePicker With {.Name = "dtpEnd", .Format = DateTimePickerFormat.Short, .Location = New Point(0, 40), .Size = New Size(110, 20), .TabIndex = 2, .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right}
        Me.Size = New Size(125, 60)
        Controls.AddRange(New Control() {lblPeriode, dtpStart, dtpEnd})
        Me.Name = "ucDateRangeBase"
        InitValues(cTools.FirstDayOfMonth(Today), Today)
    End Sub

    <Category("Syvoza"), Description("Titre affiché au-dessus des dates")>
    Public Property TitleText() As String
        Get
            Return lblPeriode.Text
        End Get
        Set(ByVal value As String)
            lblPeriode.Text = value
        End Set
    End Property

    <Category("Syvoza"), Description("Titre en gras")>
    Public Property TitleBold() As Boolean
        Get
            Return lblPeriode.Font.Bold
        End Get
        Set(ByVal value As Boolean)
            lblPeriode.Font = New Font(lblPeriode.Font, If(value, FontStyle.Bold, FontStyle.Regular))
        End Set
    End Property

    <Category("Syvoza"), Description("Dates non modifiables")>
    Public Property IsReadOnly() As Boolean
        Get
            Return Not dtpStart.Enabled
        End Get
        Set(ByVal value As Boolean)
            dtpStart.Enabled = Not value
            dtpEnd.Enabled = Not value
        End Set
    End Property

    ''' <summary>
    ''' False while the end date is before the start date.
    ''' </summary>
    <Category("Syvoza")>
    Public Property IsValid() As Boolean
        Get
            Return _isValid
        End Get
        Set(ByVal value As Boolean)
            _isValid = value
        End Set
    End Property

    Public Function StartDate() As Date
        Return dtpStart.Value.Date
    End Function

    Public Sub StartDate(ByVal value As Date)
        dtpStart.Value = value.Date
    End Sub

    Public Function EndDate() As Date
        Return dtpEnd.Value.Date
    End Function

    Public Sub EndDate(ByVal value As Date)
        dtpEnd.Value = value.Date
    End Sub

    Public Function StartDateStr() As String
        Return StartDate.ToShortDateString
    End Function

    ''' <summary>
    ''' End of the period; with includeTime, the day after it, so that a "&lt;" comparison keeps
    ''' every hour of the last day.
    ''' </summary>
    Public Function EndDateStr(Optional ByVal includeTime As Boolean = False) As String
        If includeTime Then Return EndDate.AddDays(1).ToShortDateString
        Return EndDate.ToShortDateString
    End Function

    ''' <summary>
    ''' SQL condition keeping the period on a column: "col &gt;= 'start' AND col &lt;= 'end'", or
    ''' with includeTime (a column holding hours) "col &gt;= 'start' AND col &lt; 'end + 1 day'".
    ''' </summary>
    Public Function SearchInterval(ByVal fieldName As String, Optional ByVal includeTime As Boolean = False) As String
        If includeTime Then
            Return String.Format("{0} >= '{1:yyyyMMdd}' AND {0} < '{2:yyyyMMdd}'", fieldName, StartDate, EndDate.AddDays(1))
        End If
        Return String.Format("{0} >= '{1:yyyyMMdd}' AND {0} <= '{2:yyyyMMdd}'", fieldName, StartDate, EndDate)
    End Function

    ''' <summary>
    ''' Sets both dates without raising ValueChanged.
    ''' </summary>
    Public Sub InitValues(ByVal startDate As Date, ByVal endDate As Date)
        initializing = True
        If startDate >= dtpStart.MinDate AndAlso startDate <= dtpStart.MaxDate Then dtpStart.Value = startDate.Date
        If endDate >= dtpEnd.MinDate AndAlso endDate <= dtpEnd.MaxDate Then dtpEnd.Value = endDate.Date
        initializing = False
        CheckRange()
    End Sub

    Public Sub SetToolTip(ByVal msg As String)
        tt.SetToolTip(Me, msg)
        tt.SetToolTip(lblPeriode, msg)
        tt.SetToolTip(dtpStart, msg)
        tt.SetToolTip(dtpEnd, msg)
    End Sub

    ''' <summary>
    ''' A key typed in the dates; True when it was used. The shortcuts every range knows: a (year),
    ''' m (month), s (week from Monday), j (today), each up to today. Any other key is left to the
    ''' derived control's own shortcuts.
    ''' </summary>
    Public Overridable Function ProcessKey(ByVal code As Char) As Boolean
        Dim today As Date = Date.Today
        Select Case Char.ToLower(code)
            Case "a"c : StartDate(New Date(today.Year, 1, 1))
            Case "m"c : StartDate(New Date(today.Year, today.Month, 1))
            Case "s"c : StartDate(today.AddDays(-((CInt(today.DayOfWeek) + 6) Mod 7)))
            Case "j"c : StartDate(today)
            Case Else : Return False
        End Select
        EndDate(today)
        Return True
    End Function

    Private Sub CheckRange()
        _isValid = dtpEnd.Value.Date >= dtpStart.Value.Date
        err.SetError(dtpEnd, If(_isValid, "", My.Resources.TxtLaDateDeFinEstAnterieureALaDateDeDebut))
    End Sub

    Private Sub dates_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dtpStart.ValueChanged, dtpEnd.ValueChanged
        If initializing Then Exit Sub
        CheckRange()
        RaiseEvent ValueChanged(Me, EventArgs.Empty)
    End Sub

    Private Sub dates_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles dtpStart.KeyPress, dtpEnd.KeyPress
        If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso ProcessKey(e.KeyChar) Then e.Handled = True
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso baseComponents IsNot Nothing Then baseComponents.Dispose()
        MyBase.Dispose(disposing)
    End Sub

End Class
