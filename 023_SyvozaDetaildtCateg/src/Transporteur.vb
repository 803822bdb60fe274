' Maps the Transporteur table to a LINQ to SQL entity with a database-generated id, a name of at
' most 50 characters and the set of TransportTarif rows that reference it through idTransporteur.
' Setters raise changing and changed notifications only when the value differs, and the callbacks
' handed to the set keep each tarif's Transporteur reference in line with its membership in
' TransportTarifs.
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel
#Region "Transporteur*"
<Table(Name:="dbo.Transporteur")> _
Public Class Transporteur
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    Private Shared emptyChangingEventArgs As New PropertyChangingEventArgs(String.Empty)

    Private _id As Integer

    Private _nom As String

    Private _TransportTarifs As EntitySet(Of TransportTarif)

    Public Sub New()
        Me._TransportTarifs = New EntitySet(Of TransportTarif)(AddressOf Me.attach_TransportTarifs, AddressOf Me.detach_TransportTarifs)
    End Sub

    ''' <summary>
    ''' The identity value is read back into _id after insert by AutoSync.OnInsert; until then it
    ''' holds what was set, 0 by default.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(value As Integer)
            If ((Me._id = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_nom", DbType:="VarChar(50) NOT NULL", CanBeNull:=False)> _
    Public Property nom() As String
        Get
            Return Me._nom
        End Get
        Set(value As String)
            ' Ordinal, case-sensitive comparison, so a case-only edit still counts as a change.
            If (String.Equals(Me._nom, value) = False) Then
                Me.SendPropertyChanging()
                Me._nom = value
                Me.SendPropertyChanged("nom")
            End If
        End Set
    End Property

    <Association(Name:="Transporteur_TransportTarif", Storage:="_TransportTarifs", ThisKey:="id", OtherKey:="idTransporteur")> _
    Public Property TransportTarifs() As EntitySet(Of TransportTarif)
        Get
            Return Me._TransportTarifs
        End Get
        Set(value As EntitySet(Of TransportTarif))
            ' Assign refills the existing set, so the attach and detach callbacks run for each
            ' tarif moved in or out.
            Me._TransportTarifs.Assign(value)
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

    ''' <summary>
    ''' Run when a tarif is added; pointing its reference here keeps both sides of the association
    ''' consistent.
    ''' </summary>
    Private Sub attach_TransportTarifs(entity As TransportTarif)
        Me.SendPropertyChanging()
        entity.Transporteur = Me
    End Sub

    ''' <summary>
    ''' Run when a tarif leaves the set; clearing its reference stops it from still naming this
    ''' carrier.
    ''' </summary>
    Private Sub detach_TransportTarifs(entity As TransportTarif)
        Me.SendPropertyChanging()
        entity.Transporteur = Nothing
    End Sub
End Class
#End Region
