' Maps one row of the dbo.Ticket table for LINQ to SQL and reports every change through the two
' property-change events. Each setter follows the same order. It skips the update when the value
' is equal, raises PropertyChanging, stores the field, then raises PropertyChanged with the
' property name, so a listener on PropertyChanging sees the object before it changes. The Caisse
' association and the idCaisse column share state. The association setter keeps _idCaisse and the
' owning Caisse's Tickets collection in step, while the idCaisse setter refuses a new key once the
' association holds an entity.
Namespace ECaisse
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Ticket")>  _
Public Class Ticket
    Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
    
    ''' <summary>
    ''' One instance, created once, is passed on every PropertyChanging raise, so announcing a
    ''' change allocates nothing; because it is the same for every property, it does not identify
    ''' which property is about to change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As System.ComponentModel.PropertyChangingEventArgs = New System.ComponentModel.PropertyChangingEventArgs(String.Empty)
    
    Private _id As Integer
    
    Private _idCaisse As Integer
    
    Private _idVendeur As Integer
    
    Private _montant As Decimal
    
    Private _nomClient As String
    
    Private _optionTicket As System.Nullable(Of Integer)
    
    Private _heure As Date
    
    Private _idFidel As System.Nullable(Of Integer)
    
    Private _obs As String
    
    Private _detaxeInfo As String
    
    Private _idPreviousTicket As System.Nullable(Of Integer)
    
    Private _dateChange As System.Nullable(Of Date)
    
    Private _empreinte As String
    
    ''' <summary>
    ''' Holds the related Caisse row; HasLoadedOrAssignedValue on it tells whether that row has been
    ''' loaded or assigned, which decides whether idCaisse may still be set directly.
    ''' </summary>
    Private _Caisse As System.Data.Linq.EntityRef(Of Caisse)
    
    Public Sub New()
        MyBase.New
        ' Starts empty, with no loaded or assigned entity, so idCaisse can be set freely until the
        ' association is loaded or assigned.
        Me._Caisse = New System.Data.Linq.EntityRef(Of Caisse)
    End Sub
    
    ''' <summary>
    ''' The database generates this key on insert and AutoSync.OnInsert copies it back after the
    ''' insert, so a new Ticket reads 0 here until it has been saved.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=Global.System.Data.Linq.Mapping.AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
    Public Property id() As Integer
        Get
            Return Me._id
        End Get
        Set
            If ((Me._id = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idCaisse", DbType:="Int NOT NULL")>  _
    Public Property idCaisse() As Integer
        Get
            Return Me._idCaisse
        End Get
        Set
            If ((Me._idCaisse = value)  _
                        = false) Then
                ' Once the Caisse association is loaded or assigned, the key is owned by it, and
                ' changing the raw id would leave the two out of step; the setter throws instead,
                ' so callers must assign Caisse to move the ticket.
                If Me._Caisse.HasLoadedOrAssignedValue Then
                    Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
                End If
                Me.SendPropertyChanging
                Me._idCaisse = value
                Me.SendPropertyChanged("idCaisse")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idVendeur", DbType:="Int NOT NULL")>  _
    Public Property idVendeur() As Integer
        Get
            Return Me._idVendeur
        End Get
        Set
            If ((Me._idVendeur = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._idVendeur = value
                Me.SendPropertyChanged("idVendeur")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_montant", DbType:="Decimal(19,2) NOT NULL")>  _
    Public Property montant() As Decimal
        Get
            Return Me._montant
        End Get
        Set
            ' Decimal equality is numeric, so assigning 10.00 over 10.0 counts as no change and
            ' raises no events; the column keeps two decimal places.
            If ((Me._montant = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._montant = value
                Me.SendPropertyChanged("montant")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nomClient", DbType:="VarChar(30)")>  _
    Public Property nomClient() As String
        Get
            Return Me._nomClient
        End Get
        Set
            ' String.Equals treats Nothing and an empty string as different, so switching between
            ' them raises both events even though both may look blank.
            If (String.Equals(Me._nomClient, value) = false) Then
                Me.SendPropertyChanging
                Me._nomClient = value
                Me.SendPropertyChanged("nomClient")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_optionTicket", DbType:="Int")>  _
    Public Property optionTicket() As System.Nullable(Of Integer)
        Get
            Return Me._optionTicket
        End Get
        Set
            ' Nullable Equals treats Nothing against Nothing as equal and Nothing against 5 as
            ' different, so clearing an option that is already empty raises nothing.
            If (Me._optionTicket.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._optionTicket = value
                Me.SendPropertyChanged("optionTicket")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_heure", DbType:="DateTime NOT NULL")>  _
    Public Property heure() As Date
        Get
            Return Me._heure
        End Get
        Set
            ' Date equality compares ticks only, so a value that differs just in its Kind is not
            ' treated as a change.
            If ((Me._heure = value)  _
                        = false) Then
                Me.SendPropertyChanging
                Me._heure = value
                Me.SendPropertyChanged("heure")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idFidel", DbType:="Int")>  _
    Public Property idFidel() As System.Nullable(Of Integer)
        Get
            Return Me._idFidel
        End Get
        Set
            If (Me._idFidel.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._idFidel = value
                Me.SendPropertyChanged("idFidel")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_obs", DbType:="VarChar(255)")>  _
    Public Property obs() As String
        Get
            Return Me._obs
        End Get
        Set
            If (String.Equals(Me._obs, value) = false) Then
                Me.SendPropertyChanging
                Me._obs = value
                Me.SendPropertyChanged("obs")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_detaxeInfo", DbType:="VarChar(255)")>  _
    Public Property detaxeInfo() As String
        Get
            Return Me._detaxeInfo
        End Get
        Set
            If (String.Equals(Me._detaxeInfo, value) = false) Then
                Me.SendPropertyChanging
                Me._detaxeInfo = value
                Me.SendPropertyChanged("detaxeInfo")
            End If
        End Set
    End Property
    
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idPreviousTicket", DbType:="Int")>  _
    Public Property idPreviousTicket() As System.Nullable(Of Integer)
        Get
            Return Me._idPreviousTicket
        End Get
        Set
            If (Me._idPreviousTicket.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._idPreviousTicket = value
                Me.SendPropertyChanged("idPreviousTicket")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' The column is SmallDateTime, which SQL Server stores to the minute, so seconds set here do
    ''' not survive a save and reload.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dateChange", DbType:="SmallDateTime")>  _
    Public Property dateChange() As System.Nullable(Of Date)
        Get
            Return Me._dateChange
        End Get
        Set
            If (Me._dateChange.Equals(value) = false) Then
                Me.SendPropertyChanging
                Me._dateChange = value
                Me.SendPropertyChanged("dateChange")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' Unlike the VarChar text columns, this one is NVarChar, so Unicode characters are kept.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_empreinte", DbType:="NVarChar(256)")>  _
    Public Property empreinte() As String
        Get
            Return Me._empreinte
        End Get
        Set
            If (String.Equals(Me._empreinte, value) = false) Then
                Me.SendPropertyChanging
                Me._empreinte = value
                Me.SendPropertyChanged("empreinte")
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' This side holds the foreign key: ThisKey idCaisse is matched against the Caisse's id.
    ''' </summary>
    <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Caisse_Ticket", Storage:="_Caisse", ThisKey:="idCaisse", OtherKey:="id", IsForeignKey:=true)>  _
    Public Property Caisse() As Caisse
        Get
            Return Me._Caisse.Entity
        End Get
        Set
            Dim previousValue As Caisse = Me._Caisse.Entity
            ' Proceeds when the entity differs or when the reference has never been loaded or
            ' assigned, so even assigning Nothing to an untouched ticket marks the association as
            ' assigned.
            If ((Object.Equals(previousValue, value) = false)  _
                        OrElse (Me._Caisse.HasLoadedOrAssignedValue = false)) Then
                Me.SendPropertyChanging
                ' Unlinks from the previous Caisse, clearing the reference before the ticket
                ' leaves that Caisse's Tickets collection.
                If (Not (previousValue) Is Nothing) Then
                    Me._Caisse.Entity = Nothing
                    previousValue.Tickets.Remove(Me)
                End If
                Me._Caisse.Entity = value
                If (Not (value) Is Nothing) Then
                    ' Example: assigning a Caisse whose id is 3 adds this ticket to its Tickets
                    ' and writes 3 straight into _idCaisse, bypassing the idCaisse setter, so no
                    ' separate idCaisse change event is raised.
                    value.Tickets.Add(Me)
                    Me._idCaisse = value.id
                Else
                    ' Clearing the association resets the key to 0, the Integer default, because
                    ' the field is a plain Integer and cannot hold Nothing.
                    Me._idCaisse = CType(Nothing,Integer)
                End If
                Me.SendPropertyChanged("Caisse")
            End If
        End Set
    End Property
    
    Public Event PropertyChanging As System.ComponentModel.PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Overridable Sub SendPropertyChanging()
        ' Raises the event only when there is at least one subscriber; PropertyChangingEvent is
        ' the backing field that VB creates for the event.
        If ((Not (Me.PropertyChangingEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
        End If
    End Sub
    
    ''' <summary>
    ''' Receives the property name as a literal string from each setter, so renaming a property also
    ''' means updating that string.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If ((Not (Me.PropertyChangedEvent) Is Nothing)  _
                    = true) Then
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class
End Namespace
