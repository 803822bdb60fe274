' Maps each row of the dbo.BonAchatAutomatique table to an object for LINQ to SQL, with one
' property per column. Every property setter compares the incoming value with the stored field.
' Only when they differ does it raise PropertyChanging, write the field, and then raise
' PropertyChanged with the property name. The two Send methods at the end are the single path for
' those events, so a DataContext tracking this object is told of each edit both before and after
' it happens.
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Linq.Expressions


<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.BonAchatAutomatique")>  _
Public Class BonAchatAutomatique
	Implements INotifyPropertyChanging, INotifyPropertyChanged
	
	''' <summary>
	''' Shared by all instances and passed on every PropertyChanging, so raising that event
	''' allocates nothing. Its empty name means listeners are not told which property is about to
	''' change.
	''' </summary>
	Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
	
	Private _Id As Integer
	
	Private _idArt As Long
	
	Private _idMag As Integer
	
	Private _offreDebut As Date

	Private _offreFin As Date

       Private _pourcentage As Decimal

       Private _validiteDebut As Date

       Private _validiteFin As Date

	Private _label As String

	''' <summary>
	''' Identity primary key filled by the database. After an insert is submitted, AutoSync.OnInsert
	''' reads the generated number back into _Id, so a value set here before inserting is not what
	''' gets stored.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_Id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)> _
	Public Property Id() As Integer
		Get
			Return Me._Id
		End Get
		Set
			' Equal values return without raising either event, so reassigning the same number
			' produces no change notification.
			If ((Me._Id = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._Id = value
				Me.SendPropertyChanged("Id")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idArt", DbType:="BigInt NOT NULL")> _
	Public Property idArt() As Long
		Get
			Return Me._idArt
		End Get
		Set
			If ((Me._idArt = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._idArt = value
				Me.SendPropertyChanged("idArt")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMag", DbType:="Int NOT NULL")> _
	Public Property idMag() As Integer
		Get
			Return Me._idMag
		End Get
		Set
			If ((Me._idMag = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._idMag = value
				Me.SendPropertyChanged("idMag")
			End If
		End Set
	End Property

	''' <summary>
	''' SmallDateTime keeps minutes only and accepts a limited range of years, so seconds are
	''' dropped and a Date left at its .NET default cannot be stored. The same holds for the other
	''' three date columns.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_offreDebut", DbType:="SmallDateTime NOT NULL")> _
	Public Property offreDebut() As Date
		Get
			Return Me._offreDebut
		End Get
		Set
			If ((Me._offreDebut = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._offreDebut = value
				Me.SendPropertyChanged("offreDebut")
			End If
		End Set
	End Property

	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_offreFin", DbType:="SmallDateTime NOT NULL")> _
	Public Property offreFin() As Date
		Get
			Return Me._offreFin
		End Get
		Set
			If ((Me._offreFin = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._offreFin = value
				Me.SendPropertyChanged("offreFin")
			End If
		End Set
	End Property

	''' <summary>
	''' Decimal(18,0) has scale 0, so the column holds whole numbers only, and a value such as 12.5
	''' set here does not come back with its fraction after a round trip.
	''' </summary>
	<Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_pourcentage", DbType:="Decimal(18,0) NOT NULL")> _
	Public Property pourcentage() As Decimal
		Get
			Return Me._pourcentage
		End Get
		Set
			If ((Me._pourcentage = value) _
					= false) Then
				Me.SendPropertyChanging
				Me._pourcentage = value
				Me.SendPropertyChanged("pourcentage")
			End If
		End Set
	End Property

       <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_validiteDebut", DbType:="SmallDateTime NOT NULL")> _
       Public Property validiteDebut() As Date
           Get
               Return Me._validiteDebut
           End Get
           Set
               If ((Me._validiteDebut = value)  _
                           = false) Then
                   Me.SendPropertyChanging
                   Me._validiteDebut = value
                   Me.SendPropertyChanged("validiteDebut")
               End If
           End Set
       End Property

       <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_validiteFin", DbType:="SmallDateTime NOT NULL")> _
	Public Property validiteFin() As Date
		Get
			Return Me._validiteFin
		End Get
		Set
			If ((Me._validiteFin = value)  _
						= false) Then
				Me.SendPropertyChanging
				Me._validiteFin = value
				Me.SendPropertyChanged("validiteFin")
			End If
		End Set
	End Property

       <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_label", DbType:="VarChar(50) NOT NULL", CanBeNull:=false)> _
       Public Property label() As String
           Get
               Return Me._label
           End Get
           Set
               ' The shared String.Equals is used because _label starts as Nothing, where an
               ' instance Equals call would throw. The column is NOT NULL with CanBeNull false, so
               ' a label must be set before the row is submitted.
               If (String.Equals(Me._label, value) = false) Then
                   Me.SendPropertyChanging
                   Me._label = value
                   Me.SendPropertyChanged("label")
               End If
           End Set
       End Property

	Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
	
	Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	''' <summary>
	''' Raised before the field is written so a listener can capture the old state. The Nothing
	''' check skips raising when no handler is attached.
	''' </summary>
	Protected Overridable Sub SendPropertyChanging()
		If ((Me.PropertyChangingEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
		End If
	End Sub
	
	Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
		If ((Me.PropertyChangedEvent Is Nothing)  _
					= false) Then
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
		End If
	End Sub
End Class
