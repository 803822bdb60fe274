' Maps four database tables to LINQ to SQL entity classes, each keyed by a composite primary key
' of two integer columns. Each class reports edits through property-changing and property-changed
' events so a change-tracking context can notice them. Every setter follows the same order: it
' compares the values, raises the changing event, stores the field, then raises the changed event
' naming the property. FilterCli and FilterMag also hold a reference to a FournMag row joined on
' id. Assigning that reference keeps the FournMag collection and the local id in step, and once
' the reference is set, id can no longer be written directly.
Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping

Namespace EMultiList

   ''' <summary>
   ''' Row type for dbo.magView, keyed on idPoste and idMag together. It has no associations, so
   ''' either key column can be written at any time.
   ''' </summary>
   <Table(Name:="dbo.magView")> _
   Public Class magView
      Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

      ''' <summary>
      ''' Shared by all instances. The changing event always carries an empty property name, so
      ''' listeners learn only that something on this row is about to change, not what.
      ''' </summary>
      Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(System.String.Empty)

      Private _idPoste As Int32

      Private _idMag As Int32


      Public Sub New()
         MyBase.New()
      End Sub


      <Column(Storage:="_idPoste", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
      Public Property idPoste() As Int32

         Get
            Return Me._idPoste
         End Get

         Set

            ' Assigning the value already held does nothing and raises no events.
            If (Me._idPoste <> value) Then
               Me.SendPropertyChanging()
               Me._idPoste = value
               Me.SendPropertyChanged("idPoste")
            End If

         End Set

      End Property


      <Column(Storage:="_idMag", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
      Public Property idMag() As Int32

         Get
            Return Me._idMag
         End Get

         Set

            If (Me._idMag <> value) Then
               Me.SendPropertyChanging()
               Me._idMag = value
               Me.SendPropertyChanged("idMag")
            End If

         End Set

      End Property


      Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging

      Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged


      Protected Overridable Sub SendPropertyChanging()

         ' Events are raised only when a handler is attached. With none, the setters still update
         ' their fields without any notification.
         If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
         End If

      End Sub

      ''' <summary>
      ''' Unlike the changing event, this one names the property; for example, "idMag" after idMag
      ''' goes from 3 to 5.
      ''' </summary>
      Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])

         If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
         End If

      End Sub

   End Class

   ''' <summary>
   ''' Row type for dbo.FilterCli, keyed on id and uId, where id also serves as the foreign key to a
   ''' FournMag row.
   ''' </summary>
   <Table(Name:="dbo.FilterCli")> _
   Public Class FilterCli
      Implements INotifyPropertyChanging, INotifyPropertyChanged

      Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

      Private _id As Int32

      Private _uId As Int32

      ''' <summary>
      ''' Defers the FournMag entity. HasLoadedOrAssignedValue reports whether it has been loaded or
      ''' set, which decides whether id may still be written.
      ''' </summary>
      Private _FournMag As EntityRef(Of FournMag)

      Public Sub New()
         MyBase.New()
         ' Created up front so the association getter and setter always have a reference holder to
         ' work with.
         Me._FournMag = New EntityRef(Of FournMag)()
      End Sub

      <Column(Storage:="_id", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
      Public Property id() As Int32
         Get
            Return Me._id
         End Get
         Set(ByVal value As Int32)
            If ((Me._id = value) _
                  = False) Then
               ' Once the FournMag reference is loaded or assigned, id belongs to the association.
               ' Changing it here would leave the key disagreeing with the referenced row, so the
               ' write is refused with an exception instead.
               If Me._FournMag.HasLoadedOrAssignedValue Then
                  Throw New ForeignKeyReferenceAlreadyHasValueException()
               End If
               Me.SendPropertyChanging()
               Me._id = value
               Me.SendPropertyChanged("id")
            End If
         End Set
      End Property

      <Column(Storage:="_uId", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
      Public Property uId() As Int32
         Get
            Return Me._uId
         End Get
         Set(ByVal value As Int32)
            If ((Me._uId = value) _
                  = False) Then
               Me.SendPropertyChanging()
               Me._uId = value
               Me.SendPropertyChanged("uId")
            End If
         End Set
      End Property

      ''' <summary>
      ''' This row's id is matched against FournMag.id.
      ''' </summary>
      <Association(Name:="FournMag_FilterCli", Storage:="_FournMag", ThisKey:="id", OtherKey:="id", IsForeignKey:=True)> _
      Public Property FournMag() As FournMag
         Get
            Return Me._FournMag.Entity
         End Get
         Set(ByVal value As FournMag)
            Dim previousValue As FournMag = Me._FournMag.Entity
            ' The setter proceeds when the entity differs, or, even when the two are equal, when
            ' nothing has been loaded or assigned yet. This way a first assignment of Nothing
            ' still marks the reference as assigned.
            If ((Object.Equals(previousValue, value) = False) _
                  OrElse (Me._FournMag.HasLoadedOrAssignedValue = False)) Then
               Me.SendPropertyChanging()
               ' The reference is cleared before the Remove call. Any re-entrant assignment of
               ' Nothing made during removal then finds previous and new values equal with a value
               ' assigned, and does nothing.
               If (Not (previousValue) Is Nothing) Then
                  Me._FournMag.Entity = Nothing
                  previousValue.FilterClis.Remove(Me)
               End If
               Me._FournMag.Entity = value
               ' id is written through its field, bypassing the id setter, which would throw now
               ' that an entity is assigned. For example, linking to a FournMag whose id is 42
               ' sets id to 42, and clearing the link resets id to 0.
               If (Not (value) Is Nothing) Then
                  value.FilterClis.Add(Me)
                  Me._id = value.id
               Else
                  Me._id = CType(Nothing, Int32)
               End If
               ' Only FournMag is reported as changed, even when id changed along with it.
               Me.SendPropertyChanged("FournMag")
            End If
         End Set
      End Property
      Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

      Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

      Protected Overridable Sub SendPropertyChanging()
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

   ''' <summary>
   ''' Same composite key of id and uId as FilterCli but with no association, so id can be changed
   ''' freely.
   ''' </summary>
   <Table(Name:="dbo.FilterCliMag")> _
   Public Class FilterCliMag
      Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

      Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(System.String.Empty)

      Private _id As Int32

      Private _uId As Int32

      Public Sub New()
         MyBase.New()
      End Sub


      <Column(Storage:="_id", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
      Public Property id() As Int32
         Get
            Return Me._id
         End Get
         Set
            If (Me._id <> value) Then
               Me.SendPropertyChanging()
               Me._id = value
               Me.SendPropertyChanged("id")
            End If
         End Set
      End Property

      <Column(Storage:="_uId", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
      Public Property uId() As Int32
         Get
            Return Me._uId
         End Get
         Set
            If (Me._uId <> value) Then
               Me.SendPropertyChanging()
               Me._uId = value
               Me.SendPropertyChanged("uId")
            End If
         End Set
      End Property

      Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging

      Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

      ''' <summary>
      ''' Raised before every field write, always with the shared empty-name arguments.
      ''' </summary>
      Protected Overridable Sub SendPropertyChanging()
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

   ''' <summary>
   ''' Mirrors FilterCli, with the association pointing into the FilterMags collection of FournMag
   ''' instead.
   ''' </summary>
   <Table(Name:="dbo.FilterMag")> _
   Public Class FilterMag
      Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged

      Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(System.String.Empty)

      Private _id As Int32

      Private _uId As Int32

      Private _FournMag As EntityRef(Of FournMag)

      Public Sub New()
         MyBase.New()
         Me._FournMag = New EntityRef(Of FournMag)()
      End Sub

      <Column(Storage:="_id", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
      Public Property id() As Int32
         Get
            Return Me._id
         End Get
         Set(ByVal value As Int32)
            If ((Me._id = value) _
                  = False) Then
               ' As in FilterCli, a loaded or assigned FournMag owns id, so a direct change is
               ' refused.
               If Me._FournMag.HasLoadedOrAssignedValue Then
                  Throw New ForeignKeyReferenceAlreadyHasValueException()
               End If
               Me.SendPropertyChanging()
               Me._id = value
               Me.SendPropertyChanged("id")
            End If
         End Set
      End Property

      <Column(Storage:="_uId", DbType:="Int NOT NULL", IsPrimaryKey:=True)> _
      Public Property uId() As Int32
         Get
            Return Me._uId
         End Get
         Set(ByVal value As Int32)
            If ((Me._uId = value) _
                  = False) Then
               Me.SendPropertyChanging()
               Me._uId = value
               Me.SendPropertyChanged("uId")
            End If
         End Set
      End Property

      <Association(Name:="FournMag_FilterMag", Storage:="_FournMag", ThisKey:="id", OtherKey:="id", IsForeignKey:=True)> _
      Public Property FournMag() As FournMag
         Get
            Return Me._FournMag.Entity
         End Get
         Set(ByVal value As FournMag)
            Dim previousValue As FournMag = Me._FournMag.Entity
            ' As in FilterCli, a first assignment proceeds even when the value equals the current
            ' empty entity.
            If ((Object.Equals(previousValue, value) = False) _
                  OrElse (Me._FournMag.HasLoadedOrAssignedValue = False)) Then
               Me.SendPropertyChanging()
               ' The link is cleared before removal from FilterMags, so a re-entrant clear during
               ' the Remove call finds nothing to change.
               If (Not (previousValue) Is Nothing) Then
                  Me._FournMag.Entity = Nothing
                  previousValue.FilterMags.Remove(Me)
               End If
               Me._FournMag.Entity = value
               If (Not (value) Is Nothing) Then
                  value.FilterMags.Add(Me)
                  ' The key is copied from the new parent through the field; a Nothing parent
                  ' leaves id at 0.
                  Me._id = value.id
               Else
                  Me._id = CType(Nothing, Int32)
               End If
               ' id changes here are not announced separately; listeners see only FournMag.
               Me.SendPropertyChanged("FournMag")
            End If
         End Set
      End Property
      Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

      Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

      Protected Overridable Sub SendPropertyChanging()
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

End Namespace
