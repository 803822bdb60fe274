' Maps dbo.TVA rows, an integer key with an optional decimal rate, and raises PropertyChanging and
' PropertyChanged around every real change to either column.
Option Strict Off
Option Explicit On

Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel

<Table(Name:="dbo.TVA")> _
Public Class TVA
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' One shared argument object with an empty property name serves every PropertyChanging
    ''' notification.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _id As Integer
    Private _tva As System.Nullable(Of Decimal)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Neither IDENTITY nor database-generated, so the caller must set id before insert, and
    ''' nothing is copied back after it.
    ''' </summary>
    <Column(Storage:="_id", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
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
    ''' Decimal(5,2) holds at most three digits before the point and two after, for example 999.99.
    ''' Nothing stands for a row with no rate.
    ''' </summary>
    <Column(Storage:="_tva", DbType:="Decimal(5,2)")> _
    Public Property tva() As System.Nullable(Of Decimal)
        Get
            Return Me._tva
        End Get
        Set(ByVal value As System.Nullable(Of Decimal))
            ' Nullable.Equals counts two Nothing values as equal and Nothing against 20.00 as a
            ' change.
            If (Me._tva.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._tva = value
                Me.SendPropertyChanged("tva")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Overridable Sub SendPropertyChanging()
        ' The event is raised only if a handler is attached; otherwise the setter writes silently.
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub

    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As String)
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

End Class
