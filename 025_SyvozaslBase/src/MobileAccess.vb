' LINQ to SQL entity for dbo.MobileAccess rows, each keyed by a single guid string. Each row ties
' that key to a company code and three integer ids. Setters use the same compare,
' SendPropertyChanging, assign, SendPropertyChanged sequence, so an unchanged value raises
' nothing. Here, unlike the row key, idPoste is an ordinary column.
Imports System.Data.Linq.Mapping

<Table(Name:="dbo.MobileAccess")> _
Public Class MobileAccess
    Implements System.ComponentModel.INotifyPropertyChanged
    Implements System.ComponentModel.INotifyPropertyChanging

    ''' <summary>
    ''' One shared argument object serves every PropertyChanging event of every instance. It does
    ''' not tell handlers which property is changing.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)

    Private _guid As String

    Private _codeCompany As String

    Private _idMag As Integer

    Private _idVendeur As Integer

    Private _idPoste As Integer

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The sole primary key. Two MobileAccess objects with equal guid strings represent the same
    ''' row. The comparison is case-sensitive, as the setter's ordinal String.Equals shows.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_guid", [DbType]:="VarChar(50) NOT NULL", CanBeNull:=False, IsPrimaryKey:=True)> _
    Public Property guid() As String
        Get
            Return Me._guid
        End Get
        Set(ByVal value As String)
            ' Shared String.Equals tolerates Nothing. Setting Nothing over Nothing is treated as
            ' no change, while "x" over Nothing counts as a change.
            If (String.Equals(Me._guid, value) = False) Then
                ' Raised before the field is overwritten, so a listener reading guid at this point
                ' still sees the old key.
                Me.SendPropertyChanging()
                Me._guid = value
                Me.SendPropertyChanged("guid")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_codeCompany", [DbType]:="VarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property codeCompany() As String
        Get
            Return Me._codeCompany
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._codeCompany, value) = False) Then
                Me.SendPropertyChanging()
                Me._codeCompany = value
                Me.SendPropertyChanged("codeCompany")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMag", [DbType]:="Int NOT NULL")> _
    Public Property idMag() As Integer
        Get
            Return Me._idMag
        End Get
        Set(ByVal value As Integer)
            ' Plain integer comparison. Assigning 0 to a freshly constructed object, whose field
            ' defaults to 0, raises no events.
            If ((Me._idMag = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idMag = value
                Me.SendPropertyChanged("idMag")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idVendeur", [DbType]:="Int NOT NULL")> _
    Public Property idVendeur() As Integer
        Get
            Return Me._idVendeur
        End Get
        Set(ByVal value As Integer)
            If ((Me._idVendeur = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idVendeur = value
                Me.SendPropertyChanged("idVendeur")
            End If
        End Set
    End Property

    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idPoste", [DbType]:="Int NOT NULL")> _
    Public Property idPoste() As Integer
        Get
            Return Me._idPoste
        End Get
        Set(ByVal value As Integer)
            ' Same guard as the other integer setters. idPoste is not part of this table's key, so
            ' changing it only alters a regular column.
            If ((Me._idPoste = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idPoste = value
                Me.SendPropertyChanged("idPoste")
            End If
        End Set
    End Property

    ''' <summary>
    ''' PropertyChangingEvent is VB's hidden backing field for the event. It stays Nothing until a
    ''' handler attaches, so nothing is raised for objects that nobody observes.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' A fresh argument object is built per call so the changed property's name reaches handlers.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub

End Class
