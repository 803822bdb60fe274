' Maps dbo.MentionFacture rows, each a required name of up to 25 characters and a required text of
' up to 500, keyed by a database-generated id. Every setter skips equal values and raises
' PropertyChanging before the write and PropertyChanged after it.
Option Strict Off
Option Explicit On

Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel

<Table(Name:="dbo.MentionFacture")> _
Public Class MentionFacture
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' A single shared, nameless argument object is reused for every PropertyChanging notification
    ''' from any MentionFacture instance.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _id As Integer

    Private _nom As String

    Private _mention As String

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' IDENTITY key: the value is assigned by the database on insert and copied back into _id by
    ''' AutoSync.OnInsert, so it reads 0 before submission.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set(ByVal value As Integer)
            If ((Me._id = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    ''' <summary>
    ''' CanBeNull:=False declares the column non-nullable to the mapping; the setter itself does no
    ''' null check. String.Equals compares without throwing when either side is Nothing.
    ''' </summary>
    <Column(Storage:="_nom", DbType:="VarChar(25) NOT NULL", CanBeNull:=False)> _
    Public Property nom() As String
        Get
            Return Me._nom
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._nom, value) = False) Then
                Me.SendPropertyChanging()
                Me._nom = value
                Me.SendPropertyChanged("nom")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same comparison rule as nom. VarChar(500) only describes the column type; the setter does
    ''' not shorten longer text.
    ''' </summary>
    <Column(Storage:="_mention", DbType:="VarChar(500) NOT NULL", CanBeNull:=False)> _
    Public Property mention() As String
        Get
            Return Me._mention
        End Get
        Set(ByVal value As String)
            If (String.Equals(Me._mention, value) = False) Then
                Me.SendPropertyChanging()
                Me._mention = value
                Me.SendPropertyChanged("mention")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Raised only when a handler is attached, with the changed property's name, for example
    ''' "mention".
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

End Class
