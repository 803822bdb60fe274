' LINQ to SQL entity for rows of dbo.ConnexionLog, identified by the pair companyCode and idPoste.
' Every property setter follows the same sequence. It first compares the new value with the stored
' field. If they differ, it calls SendPropertyChanging, writes the field, then calls
' SendPropertyChanged with the property name. Assigning an equal value does nothing and raises no
' events. The parameterless constructor leaves every field at its default: Nothing for strings, 0,
' False and Date.MinValue.
Imports System.Data.Linq.Mapping

<Table(Name:="dbo.ConnexionLog")> _
Public Class ConnexionLog
    Implements System.ComponentModel.INotifyPropertyChanged
    Implements System.ComponentModel.INotifyPropertyChanging

    ''' <summary>
    ''' A single Shared instance is reused for every PropertyChanging event of every ConnexionLog.
    ''' This avoids an allocation per change, but handlers cannot learn from it which property is
    ''' about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

    Private _companyCode As String

    Private _idPoste As Integer

    Private _nomPoste As String

    Private _isCaisse As Boolean

    Private _version As String

    Private _lastCxDate As Date

    Private _AdresseIP As String

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' First half of the composite primary key, together with idPoste. The NOT NULL DbType and
    ''' CanBeNull False both mark the column as required.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_companyCode", [DbType]:="VarChar(50) NOT NULL", CanBeNull:=False, IsPrimaryKey:=True)> _
    Public Property companyCode() As String
        Get
            Return Me._companyCode
        End Get
        Set(ByVal value As String)
            ' The Shared String.Equals accepts Nothing on either side. Nothing to Nothing counts
            ' as equal and raises nothing. The comparison is ordinal and case-sensitive, so "ab"
            ' to "AB" counts as a change.
            If (String.Equals(Me._companyCode, value) = False) Then
                ' Changing must be raised while the field still holds the old value, so a listener
                ' can capture the original. Swapping this with the assignment would expose the new
                ' value as the original.
                Me.SendPropertyChanging()
                Me._companyCode = value
                Me.SendPropertyChanged("companyCode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second half of the composite key. Two objects with the same companyCode and idPoste describe
    ''' the same row.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idPoste", [DbType]:="Int NOT NULL", IsPrimaryKey:=True)> _
    Public Property idPoste() As Integer
        Get
            Return Me._idPoste
        End Get
        Set(ByVal value As Integer)
            ' Plain integer equality, so setting the current value again (for example 3 over 3)
            ' raises no events.
            If ((Me._idPoste = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idPoste = value
                Me.SendPropertyChanged("idPoste")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nomPoste", [DbType]:="VarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property nomPoste() As String
        Get
            Return Me._nomPoste
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._nomPoste, value) = False) Then
                Me.SendPropertyChanging()
                Me._nomPoste = value
                Me.SendPropertyChanged("nomPoste")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Bit column maps directly to Boolean. With no explicit CanBeNull, the non-nullable
    ''' property type keeps it from holding Nothing.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_isCaisse", [DbType]:="Bit NOT NULL")> _
    Public Property isCaisse() As Boolean
        Get
            Return Me._isCaisse
        End Get
        Set(ByVal value As Boolean)
            If ((Me._isCaisse = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._isCaisse = value
                Me.SendPropertyChanged("isCaisse")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_version", [DbType]:="VarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property version() As String
        Get
            Return Me._version
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._version, value) = False) Then
                Me.SendPropertyChanging()
                Me._version = value
                Me.SendPropertyChanged("version")
            End If
        End Set
    End Property

    ''' <summary>
    ''' SmallDateTime keeps only whole minutes, so SQL Server rounds the stored value. For example,
    ''' 10:15:40 is stored as 10:16 and reads back different from the value in memory.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_lastCxDate", [DbType]:="SmallDateTime NOT NULL")> _
    Public Property lastCxDate() As Date
        Get
            Return Me._lastCxDate
        End Get
        Set(ByVal value As Date)
            ' Date equality compares ticks and ignores Kind. A Local and a Utc value with the same
            ' ticks therefore count as equal and raise nothing.
            If ((Me._lastCxDate = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._lastCxDate = value
                Me.SendPropertyChanged("lastCxDate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the only column here whose DbType lacks NOT NULL, so Nothing is a legitimate stored
    ''' value. VarChar(20) caps its length.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_AdresseIP", [DbType]:="VarChar(20)")> _
    Public Property AdresseIP() As String
        Get
            Return Me._AdresseIP
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._AdresseIP, value) = False) Then
                Me.SendPropertyChanging()
                Me._AdresseIP = value
                Me.SendPropertyChanged("AdresseIP")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overridable so a derived class can change how notification happens. PropertyChangingEvent is
    ''' the hidden backing field VB generates for the event. It is Nothing until a handler is
    ''' attached.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the changing event, each call allocates new arguments carrying propertyName, so
    ''' handlers can tell which column changed.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub

End Class
