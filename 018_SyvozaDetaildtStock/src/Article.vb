' Maps rows of the dbo.Article table to objects for LINQ to SQL. Each column is a property that
' raises PropertyChanging before and PropertyChanged after a real change, so a DataContext can
' track edits. Seven EntitySet collections hold child rows whose key column matches this article's
' id. The constructor wires each set to attach/detach handlers that point the child's Article
' property at this article or clear it, so both sides of a link stay in step. Model is the one
' parent reference. Assigning it moves the article between Model collections and copies the
' model's id into idMod, which is why idMod cannot be written directly once Model is loaded or
' assigned.
Imports System.Data.Linq.Mapping
Imports System.Data.Linq
Imports System.ComponentModel

<Table(Name:="dbo.Article")> _
Public Class Article
    Implements INotifyPropertyChanging, INotifyPropertyChanged

    ''' <summary>
    ''' One shared instance with an empty property name is reused for every PropertyChanging raise,
    ''' because the event never names the property about to change; this avoids a new allocation per
    ''' change.
    ''' </summary>
    Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)

    Private _id As Long

    Private _idMod As Integer

    Private _idCoul As Integer

    Private _idTail As Integer

    ''' <summary>
    ''' Nullable because the column allows NULL, so a missing value is Nothing rather than 0.
    ''' </summary>
    Private _idLong As Global.System.Nullable(Of Integer)

    Private _dernierPA As Decimal

    Private _codeB_EAN As String

    Private _visible As Global.System.Nullable(Of Boolean)

    ''' <summary>
    ''' Each EntitySet below holds child rows whose key column (named in the Association attribute)
    ''' equals this article's id.
    ''' </summary>
    Private _InventLogDetails As EntitySet(Of InventLogDetail)

    Private _TicketLignes As EntitySet(Of TicketLigne)

    Private _VenteDiffDetails As EntitySet(Of VenteDiffDetail)

    Private _StockMags As EntitySet(Of StockMag)

    Private _StatVentes As EntitySet(Of StatVente)

    Private _StatAchats As EntitySet(Of StatAchat)

    Private _LigneLivrs As EntitySet(Of LigneLivr)

    ''' <summary>
    ''' Parent Model reference. Its HasLoadedOrAssignedValue flag decides whether idMod may still be
    ''' set directly.
    ''' </summary>
    Private _Model As EntityRef(Of Model)

    Public Sub New()
        MyBase.New()
        ' Each set gets delegates that it calls back when an entity is added or removed, so
        ' editing the collection also sets or clears that child's Article reference and thus its
        ' key.
        Me._InventLogDetails = New EntitySet(Of InventLogDetail)(AddressOf Me.attach_InventLogDetails, AddressOf Me.detach_InventLogDetails)
        Me._TicketLignes = New EntitySet(Of TicketLigne)(AddressOf Me.attach_TicketLignes, AddressOf Me.detach_TicketLignes)
        Me._VenteDiffDetails = New EntitySet(Of VenteDiffDetail)(AddressOf Me.attach_VenteDiffDetails, AddressOf Me.detach_VenteDiffDetails)
        Me._StockMags = New EntitySet(Of StockMag)(AddressOf Me.attach_StockMags, AddressOf Me.detach_StockMags)
        Me._StatVentes = New EntitySet(Of StatVente)(AddressOf Me.attach_StatVentes, AddressOf Me.detach_StatVentes)
        Me._StatAchats = New EntitySet(Of StatAchat)(AddressOf Me.attach_StatAchats, AddressOf Me.detach_StatAchats)
        Me._LigneLivrs = New EntitySet(Of LigneLivr)(AddressOf Me.attach_LigneLivrs, AddressOf Me.detach_LigneLivrs)
        Me._Model = New EntityRef(Of Model)()
    End Sub

    ''' <summary>
    ''' The identity key is generated by the database, and AutoSync.OnInsert reads the new value
    ''' back after insert; until then an unsaved article keeps the Long default of 0.
    ''' </summary>
    <Column(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)> _
    Public Property id() As Long
        Get
            Return Me._id
        End Get
        Set(ByVal value As Long)
            ' Only a real change raises the events, so assigning the current value again leaves
            ' the change tracker untouched.
            If ((Me._id = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._id = value
                Me.SendPropertyChanged("id")
            End If
        End Set
    End Property

    <Column(Storage:="_idMod", DbType:="Int NOT NULL")> _
    Public Property idMod() As Integer
        Get
            Return Me._idMod
        End Get
        Set(ByVal value As Integer)
            If ((Me._idMod = value) _
                        = False) Then
                ' Once the Model reference is loaded or assigned, the key must change through the
                ' Model property; writing the raw key would let idMod and Model disagree, so the
                ' setter throws instead.
                If Me._Model.HasLoadedOrAssignedValue Then
                    Throw New ForeignKeyReferenceAlreadyHasValueException()
                End If
                Me.SendPropertyChanging()
                Me._idMod = value
                Me.SendPropertyChanged("idMod")
            End If
        End Set
    End Property

    <Column(Storage:="_idCoul", DbType:="Int NOT NULL")> _
    Public Property idCoul() As Integer
        Get
            Return Me._idCoul
        End Get
        Set(ByVal value As Integer)
            If ((Me._idCoul = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idCoul = value
                Me.SendPropertyChanged("idCoul")
            End If
        End Set
    End Property

    <Column(Storage:="_idTail", DbType:="Int NOT NULL")> _
    Public Property idTail() As Integer
        Get
            Return Me._idTail
        End Get
        Set(ByVal value As Integer)
            If ((Me._idTail = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._idTail = value
                Me.SendPropertyChanged("idTail")
            End If
        End Set
    End Property

    <Column(Storage:="_idLong", DbType:="Int")> _
    Public Property idLong() As Global.System.Nullable(Of Integer)
        Get
            Return Me._idLong
        End Get
        Set(ByVal value As Global.System.Nullable(Of Integer))
            ' Nullable Equals compares HasValue as well as the value, so Nothing to Nothing is no
            ' change while Nothing to 5 is one.
            If (Me._idLong.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._idLong = value
                Me.SendPropertyChanged("idLong")
            End If
        End Set
    End Property

    <Column(Storage:="_dernierPA", DbType:="Decimal(19,2) NOT NULL")> _
    Public Property dernierPA() As Decimal
        Get
            Return Me._dernierPA
        End Get
        Set(ByVal value As Decimal)
            If ((Me._dernierPA = value) _
                        = False) Then
                Me.SendPropertyChanging()
                Me._dernierPA = value
                Me.SendPropertyChanged("dernierPA")
            End If
        End Set
    End Property

    <Column(Storage:="_codeB_EAN", DbType:="VarChar(15)")> _
    Public Property codeB_EAN() As String
        Get
            Return Me._codeB_EAN
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side, so clearing or first
            ' setting the code cannot throw here.
            If (String.Equals(Me._codeB_EAN, value) = False) Then
                Me.SendPropertyChanging()
                Me._codeB_EAN = value
                Me.SendPropertyChanged("codeB_EAN")
            End If
        End Set
    End Property

    <Column(Storage:="_visible", DbType:="Bit")> _
    Public Property visible() As Global.System.Nullable(Of Boolean)
        Get
            Return Me._visible
        End Get
        Set(ByVal value As Global.System.Nullable(Of Boolean))
            ' Same nullable comparison as idLong. True, False and Nothing are three distinct
            ' stored states.
            If (Me._visible.Equals(value) = False) Then
                Me.SendPropertyChanging()
                Me._visible = value
                Me.SendPropertyChanged("visible")
            End If
        End Set
    End Property

    <Association(Name:="Article_InventLogDetail", Storage:="_InventLogDetails", ThisKey:="id", OtherKey:="idArt")> _
    Public Property InventLogDetails() As EntitySet(Of InventLogDetail)
        Get
            Return Me._InventLogDetails
        End Get
        Set(ByVal value As EntitySet(Of InventLogDetail))
            ' Assign refills the existing set instead of replacing the object, so the set keeps
            ' its attach/detach callbacks.
            Me._InventLogDetails.Assign(value)
        End Set
    End Property

    <Association(Name:="Article_TicketLigne", Storage:="_TicketLignes", ThisKey:="id", OtherKey:="idArticle")> _
    Public Property TicketLignes() As EntitySet(Of TicketLigne)
        Get
            Return Me._TicketLignes
        End Get
        Set(ByVal value As EntitySet(Of TicketLigne))
            Me._TicketLignes.Assign(value)
        End Set
    End Property

    <Association(Name:="Article_VenteDiffDetail", Storage:="_VenteDiffDetails", ThisKey:="id", OtherKey:="idArt")> _
    Public Property VenteDiffDetails() As EntitySet(Of VenteDiffDetail)
        Get
            Return Me._VenteDiffDetails
        End Get
        Set(ByVal value As EntitySet(Of VenteDiffDetail))
            Me._VenteDiffDetails.Assign(value)
        End Set
    End Property

    <Association(Name:="Article_StockMag", Storage:="_StockMags", ThisKey:="id", OtherKey:="idArt")> _
    Public Property StockMags() As EntitySet(Of StockMag)
        Get
            Return Me._StockMags
        End Get
        Set(ByVal value As EntitySet(Of StockMag))
            Me._StockMags.Assign(value)
        End Set
    End Property

    <Association(Name:="Article_StatVente", Storage:="_StatVentes", ThisKey:="id", OtherKey:="idArt")> _
    Public Property StatVentes() As EntitySet(Of StatVente)
        Get
            Return Me._StatVentes
        End Get
        Set(ByVal value As EntitySet(Of StatVente))
            Me._StatVentes.Assign(value)
        End Set
    End Property

    <Association(Name:="Article_StatAchat", Storage:="_StatAchats", ThisKey:="id", OtherKey:="idArt")> _
    Public Property StatAchats() As EntitySet(Of StatAchat)
        Get
            Return Me._StatAchats
        End Get
        Set(ByVal value As EntitySet(Of StatAchat))
            Me._StatAchats.Assign(value)
        End Set
    End Property

    <Association(Name:="Article_LigneLivr", Storage:="_LigneLivrs", ThisKey:="id", OtherKey:="idArt")> _
    Public Property LigneLivrs() As EntitySet(Of LigneLivr)
        Get
            Return Me._LigneLivrs
        End Get
        Set(ByVal value As EntitySet(Of LigneLivr))
            Me._LigneLivrs.Assign(value)
        End Set
    End Property

    <Association(Name:="Model_Article", Storage:="_Model", ThisKey:="idMod", OtherKey:="id", IsForeignKey:=True)> _
    Public Property Model() As Model
        Get
            Return Me._Model.Entity
        End Get
        Set(ByVal value As Model)
            ' The old value is kept so the article can be removed from that model's collection
            ' after the reference is cleared.
            Dim previousValue As Model = Me._Model.Entity
            ' The setter also proceeds when the value is equal but the reference was never loaded
            ' or assigned, so a first assignment always marks it as assigned.
            If ((Object.Equals(previousValue, value) = False) _
                        OrElse (Me._Model.HasLoadedOrAssignedValue = False)) Then
                Me.SendPropertyChanging()
                If (Not (previousValue) Is Nothing) Then
                    ' The reference is cleared before the old model's Articles collection is told
                    ' to remove this article. If that removal calls back into this setter with
                    ' Nothing, the setter then sees an equal, assigned value and does nothing.
                    Me._Model.Entity = Nothing
                    previousValue.Articles.Remove(Me)
                End If
                ' The reference is set before Add, so a callback from the new model's collection
                ' finds the same value and stops.
                Me._Model.Entity = value
                If (Not (value) Is Nothing) Then
                    value.Articles.Add(Me)
                    ' The foreign key follows the parent; a model with id 12 makes idMod 12.
                    Me._idMod = value.id
                Else
                    ' Assigning Nothing to an Integer stores 0, so a detached article carries
                    ' idMod 0.
                    Me._idMod = Nothing
                End If
                Me.SendPropertyChanged("Model")
            End If
        End Set
    End Property

    Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raised before every change, including attach and detach of children, so a tracker can record
    ''' original values first.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanging()
        If (Not (Me.PropertyChangingEvent) Is Nothing) Then
            RaiseEvent PropertyChanging(Me, Article.emptyChangingEventArgs)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the changing event, each call builds new args carrying the changed property's name.
    ''' </summary>
    Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
        If (Not (Me.PropertyChangedEvent) Is Nothing) Then
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End If
    End Sub

    ''' <summary>
    ''' Called by _InventLogDetails when a detail is added. Setting the detail's Article to this
    ''' article runs its setter, which copies this id into the detail's idArt.
    ''' </summary>
    Private Sub attach_InventLogDetails(ByVal entity As InventLogDetail)
        Me.SendPropertyChanging()
        entity.Article = Me
    End Sub

    ''' <summary>
    ''' Called on removal from the set. Clearing the detail's Article sets its idArt to 0 through
    ''' that setter.
    ''' </summary>
    Private Sub detach_InventLogDetails(ByVal entity As InventLogDetail)
        Me.SendPropertyChanging()
        entity.Article = Nothing
    End Sub

    ''' <summary>
    ''' Same pattern as the InventLogDetails handlers, applied to TicketLigne, whose key column in
    ''' the association is idArticle.
    ''' </summary>
    Private Sub attach_TicketLignes(ByVal entity As TicketLigne)
        Me.SendPropertyChanging()
        entity.Article = Me
    End Sub

    Private Sub detach_TicketLignes(ByVal entity As TicketLigne)
        Me.SendPropertyChanging()
        entity.Article = Nothing
    End Sub

    ''' <summary>
    ''' The remaining handler pairs follow the same pattern for their own child types.
    ''' </summary>
    Private Sub attach_VenteDiffDetails(ByVal entity As VenteDiffDetail)
        Me.SendPropertyChanging()
        entity.Article = Me
    End Sub

    Private Sub detach_VenteDiffDetails(ByVal entity As VenteDiffDetail)
        Me.SendPropertyChanging()
        entity.Article = Nothing
    End Sub

    ''' <summary>
    ''' Each attach handler raises PropertyChanging on this article first, because adding a child
    ''' counts as a change to the article.
    ''' </summary>
    Private Sub attach_StockMags(ByVal entity As StockMag)
        Me.SendPropertyChanging()
        entity.Article = Me
    End Sub

    Private Sub detach_StockMags(ByVal entity As StockMag)
        Me.SendPropertyChanging()
        entity.Article = Nothing
    End Sub

    Private Sub attach_StatVentes(ByVal entity As StatVente)
        Me.SendPropertyChanging()
        entity.Article = Me
    End Sub

    Private Sub detach_StatVentes(ByVal entity As StatVente)
        Me.SendPropertyChanging()
        entity.Article = Nothing
    End Sub

    Private Sub attach_StatAchats(ByVal entity As StatAchat)
        Me.SendPropertyChanging()
        entity.Article = Me
    End Sub

    Private Sub detach_StatAchats(ByVal entity As StatAchat)
        Me.SendPropertyChanging()
        entity.Article = Nothing
    End Sub

    Private Sub attach_LigneLivrs(ByVal entity As LigneLivr)
        Me.SendPropertyChanging()
        entity.Article = Me
    End Sub

    ''' <summary>
    ''' Clearing the child's Article here reverses the matching attach handler above.
    ''' </summary>
    Private Sub detach_LigneLivrs(ByVal entity As LigneLivr)
        Me.SendPropertyChanging()
        entity.Article = Nothing
    End Sub

End Class
