' Maps label-related SQL Server tables to LINQ to SQL entity classes and exposes them, along with
' two stored procedures, through one DataContext. Callers create a dcEtiqDataContext, query its
' table properties, and submit changes. Every entity setter raises PropertyChanging before it
' writes the field and PropertyChanged after, which lets the context detect modified objects. Etiq
' and EtiqFormat are linked both ways: Etiq holds an EntityRef to its format plus the idFormat
' key, and EtiqFormat holds an EntitySet of Etiq. The EtiqFormat setter and the set's
' attach/detach callbacks keep both sides and the key in step. The procedure wrappers find their
' mapping by reflection on the running method and copy an output id back to the caller.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.Reflection


''' <summary>
''' The attribute mapping names the database; the connection string passed to the base constructor
''' still decides which server and database are actually reached.
''' </summary>
<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")>  _
Public Class dcEtiqDataContext
	Inherits System.Data.Linq.DataContext
	
	''' <summary>
	''' The mapping source is shared by every context built through a constructor that does not take
	''' one, so the attribute model of the entity classes is built per mapping source rather than
	''' per context instance.
	''' </summary>
	Private Shared mappingSource As System.Data.Linq.Mapping.MappingSource = New AttributeMappingSource()
	
  #Region "Permet de modifier la Connectionstring au lancement de l'application"
  Public Sub New()
    ' Reads the DetailConnectionString application setting each time a context is created this
    ' way.
    MyBase.New(My.MySettings.Default.DetailConnectionString, mappingSource)
  End Sub
  #End Region
  
  ''' <summary>
  ''' The connection argument is a connection string; the shared attribute mapping source is used.
  ''' </summary>
  Public Sub New(ByVal connection As String)
    MyBase.New(connection, mappingSource)
  End Sub
  
  ''' <summary>
  ''' Uses an existing connection object instead of a string, still with the shared mapping source.
  ''' </summary>
  Public Sub New(ByVal connection As System.Data.IDbConnection)
    MyBase.New(connection, mappingSource)
  End Sub
  
  ''' <summary>
  ''' The mappingSource parameter shadows the shared field, so the caller's mapping source is used
  ''' instead of the attribute one.
  ''' </summary>
  Public Sub New(ByVal connection As String, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
    MyBase.New(connection, mappingSource)
  End Sub
  
  Public Sub New(ByVal connection As System.Data.IDbConnection, ByVal mappingSource As System.Data.Linq.Mapping.MappingSource)
    MyBase.New(connection, mappingSource)
  End Sub
  
  Public ReadOnly Property Articles() As System.Data.Linq.Table(Of Article)
    Get
      ' GetTable returns the context's table for the entity type; queries built on it reach the
      ' database only when enumerated.
      Return Me.GetTable(Of Article)
    End Get
  End Property
  
  Public ReadOnly Property Etiqs() As System.Data.Linq.Table(Of Etiq)
    Get
      Return Me.GetTable(Of Etiq)
    End Get
  End Property
  
  Public ReadOnly Property EtiqFormats() As System.Data.Linq.Table(Of EtiqFormat)
    Get
      Return Me.GetTable(Of EtiqFormat)
    End Get
  End Property
  
  Public ReadOnly Property EtiqCtrls() As System.Data.Linq.Table(Of EtiqCtrl)
    Get
      Return Me.GetTable(Of EtiqCtrl)
    End Get
  End Property
  
  ''' <summary>
  ''' Exposes rows of dbo entities of type Coli through the same GetTable mechanism as the other
  ''' tables.
  ''' </summary>
  Public ReadOnly Property Colis() As System.Data.Linq.Table(Of Coli)
    Get
      Return Me.GetTable(Of Coli)
    End Get
  End Property
  
  ''' <summary>
  ''' Calls dbo.AddEtiqArtPrint. Argument order must match this method's parameter order, because
  ''' ExecuteMethodCall pairs values with the Parameter attributes it reads from the MethodInfo.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.AddEtiqArtPrint")>  _
  Public Function AddEtiqArtPrint(<Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="BigInt")> ByVal idArt As System.Nullable(Of Long), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idMag As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal qte As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idPoste As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByRef id As System.Nullable(Of Integer)) As Integer
    ' GetCurrentMethod returns this method, so the Function and Parameter attributes on it drive
    ' the procedure name and the SQL types sent, for example idArt as BigInt.
    Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo), idArt, idMag, qte, idPoste, id)
    ' Index 4 is the fifth parameter, id. Because it is ByRef, the value the procedure writes to
    ' that output parameter is copied back to the caller's variable here, including Nothing if the
    ' procedure leaves it null.
    id = CType(result.GetParameterValue(4),System.Nullable(Of Integer))
    ' The procedure's integer return value is returned separately from the output id.
    Return CType(result.ReturnValue,Integer)
  End Function
  
  ''' <summary>
  ''' Same calling pattern as AddEtiqArtPrint, but the procedure is dbo.AddEtiqColisPrint and the
  ''' first argument is idColis.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.AddEtiqColisPrint")>  _
  Public Function AddEtiqColisPrint(<Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="BigInt")> ByVal idColis As System.Nullable(Of Long), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idMag As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal qte As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idPoste As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByRef id As System.Nullable(Of Integer)) As Integer
    Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod,MethodInfo), idColis, idMag, qte, idPoste, id)
    ' The output id again comes from position 4, the fifth parameter, so the parameter list must
    ' keep id last.
    id = CType(result.GetParameterValue(4),System.Nullable(Of Integer))
    Return CType(result.ReturnValue,Integer)
  End Function
End Class

''' <summary>
''' Row of dbo.Article mapped column by column; this class has no association to other entities.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Article")>  _
Public Class Article
  Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
  
  ''' <summary>
  ''' One shared argument object with an empty property name is reused for every PropertyChanging
  ''' raise. It signals that the object is about to change without saying which property, and avoids
  ''' an allocation per write.
  ''' </summary>
  Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
  
  Private _id As Long
  
  Private _idMod As Integer
  
  Private _idCoul As Integer
  
  Private _idTail As Integer
  
  Private _idLong As System.Nullable(Of Integer)
  
  Private _dernierPA As Decimal
  
  Private _codeB_EAN As String
  
  Private _visible As System.Nullable(Of Boolean)
  
  Public Sub New()
    MyBase.New
  End Sub
  
  ''' <summary>
  ''' The database generates the identity key. AutoSync.OnInsert makes the context read the
  ''' generated value back into _id after the row is inserted, so a new Article reads 0 until then.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="BigInt NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
  Public Property id() As Long
    Get
      Return Me._id
    End Get
    Set
      ' Events fire and the field is written only when the value differs, so assigning the current
      ' value does not mark the entity as changed.
      If ((Me._id = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._id = value
        Me.SendPropertyChanged("id")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idMod", DbType:="Int NOT NULL")>  _
  Public Property idMod() As Integer
    Get
      Return Me._idMod
    End Get
    Set
      If ((Me._idMod = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._idMod = value
        Me.SendPropertyChanged("idMod")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idCoul", DbType:="Int NOT NULL")>  _
  Public Property idCoul() As Integer
    Get
      Return Me._idCoul
    End Get
    Set
      If ((Me._idCoul = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._idCoul = value
        Me.SendPropertyChanged("idCoul")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idTail", DbType:="Int NOT NULL")>  _
  Public Property idTail() As Integer
    Get
      Return Me._idTail
    End Get
    Set
      If ((Me._idTail = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._idTail = value
        Me.SendPropertyChanged("idTail")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idLong", DbType:="Int")>  _
  Public Property idLong() As System.Nullable(Of Integer)
    Get
      Return Me._idLong
    End Get
    Set
      ' Nullable Equals treats two Nothing values as equal and Nothing versus a value as
      ' different, so going from Nothing to False still counts as a change.
      If (Me._idLong.Equals(value) = false) Then
        Me.SendPropertyChanging
        Me._idLong = value
        Me.SendPropertyChanged("idLong")
      End If
    End Set
  End Property
  
  ''' <summary>
  ''' Mapped to a Decimal(19,2) NOT NULL column, so the stored value carries two decimal places.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_dernierPA", DbType:="Decimal(19,2) NOT NULL")>  _
  Public Property dernierPA() As Decimal
    Get
      Return Me._dernierPA
    End Get
    Set
      If ((Me._dernierPA = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._dernierPA = value
        Me.SendPropertyChanged("dernierPA")
      End If
    End Set
  End Property
  
  ''' <summary>
  ''' The column is nullable VarChar(15). The shared String.Equals compares safely when either side
  ''' is Nothing.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_codeB_EAN", DbType:="VarChar(15)")>  _
  Public Property codeB_EAN() As String
    Get
      Return Me._codeB_EAN
    End Get
    Set
      If (String.Equals(Me._codeB_EAN, value) = false) Then
        Me.SendPropertyChanging
        Me._codeB_EAN = value
        Me.SendPropertyChanged("codeB_EAN")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_visible", DbType:="Bit")>  _
  Public Property visible() As System.Nullable(Of Boolean)
    Get
      Return Me._visible
    End Get
    Set
      If (Me._visible.Equals(value) = false) Then
        Me.SendPropertyChanging
        Me._visible = value
        Me.SendPropertyChanged("visible")
      End If
    End Set
  End Property
  
  Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
  
  Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
  
  ''' <summary>
  ''' Called before a field is written, so a listener such as the context's change tracker can react
  ''' while the old value is still in place. PropertyChangingEvent is the backing delegate VB
  ''' creates for the event; it is Nothing when no handler is attached.
  ''' </summary>
  Protected Overridable Sub SendPropertyChanging()
    If ((Me.PropertyChangingEvent Is Nothing)  _
                = false) Then
      RaiseEvent PropertyChanging(Me, emptyChangingEventArgs)
    End If
  End Sub
  
  ''' <summary>
  ''' Unlike PropertyChanging, this builds a new argument object per call so listeners learn which
  ''' property changed.
  ''' </summary>
  Protected Overridable Sub SendPropertyChanged(ByVal propertyName As [String])
    If ((Me.PropertyChangedEvent Is Nothing)  _
                = false) Then
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End If
  End Sub
End Class

''' <summary>
''' Row of dbo.Etiq. It is the child side of EtiqFormat_Etiq, through idFormat, and the parent side
''' of Etiq_EtiqCtrl, through id.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.Etiq")>  _
Public Class Etiq
  Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
  
  Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
  
  Private _id As Integer
  
  Private _nom As String
  
  Private _idFormat As Integer
  
  Private _typeCode As Byte
  
  Private _code As String
  
  Private _utilisation As Byte
  
  ''' <summary>
  ''' Child rows whose idEtiq matches this id. The set is created in the constructor, so it is never
  ''' Nothing.
  ''' </summary>
  Private _EtiqCtrls As EntitySet(Of EtiqCtrl)
  
  ''' <summary>
  ''' Holds the loaded or assigned EtiqFormat. idFormat and this reference must agree, which the
  ''' idFormat and EtiqFormat setters enforce.
  ''' </summary>
  Private _EtiqFormat As EntityRef(Of EtiqFormat)
  
  Public Sub New()
    MyBase.New
    ' EntitySet calls these delegates when an item is added or removed, so the child's back
    ' reference follows changes made through the collection.
    Me._EtiqCtrls = New EntitySet(Of EtiqCtrl)(AddressOf Me.attach_EtiqCtrls, AddressOf Me.detach_EtiqCtrls)
    Me._EtiqFormat = New EntityRef(Of EtiqFormat)
  End Sub
  
  ''' <summary>
  ''' Database-generated identity key, read back after insert through AutoSync.OnInsert.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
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
  
  ''' <summary>
  ''' Mapped as a non-nullable 25-character column (CanBeNull false), so a row needs a name before
  ''' it is saved.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nom", DbType:="VarChar(25) NOT NULL", CanBeNull:=false)>  _
  Public Property nom() As String
    Get
      Return Me._nom
    End Get
    Set
      If (String.Equals(Me._nom, value) = false) Then
        Me.SendPropertyChanging
        Me._nom = value
        Me.SendPropertyChanged("nom")
      End If
    End Set
  End Property
  
  ''' <summary>
  ''' Raw foreign key to EtiqFormat.id. It can be set directly only while the EtiqFormat reference
  ''' has been neither loaded nor assigned.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_idFormat", DbType:="Int NOT NULL")>  _
  Public Property idFormat() As Integer
    Get
      Return Me._idFormat
    End Get
    Set
      If ((Me._idFormat = value)  _
                  = false) Then
        ' Once the reference holds a loaded or assigned format, changing only the key would leave
        ' the key and the object disagreeing. The setter therefore throws
        ' ForeignKeyReferenceAlreadyHasValueException, and callers must assign EtiqFormat instead.
        ' The check runs only when the new key differs.
        If Me._EtiqFormat.HasLoadedOrAssignedValue Then
          Throw New System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException
        End If
        Me.SendPropertyChanging
        Me._idFormat = value
        Me.SendPropertyChanged("idFormat")
      End If
    End Set
  End Property
  
  ''' <summary>
  ''' TinyInt maps to Byte, so only values 0 to 255 can be stored.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_typeCode", DbType:="TinyInt NOT NULL")>  _
  Public Property typeCode() As Byte
    Get
      Return Me._typeCode
    End Get
    Set
      If ((Me._typeCode = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._typeCode = value
        Me.SendPropertyChanged("typeCode")
      End If
    End Set
  End Property
  
  ''' <summary>
  ''' Fixed-width Char(10) column, so a value read back from the database may carry trailing spaces
  ''' that the string comparison here treats as a difference.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_code", DbType:="Char(10)")>  _
  Public Property code() As String
    Get
      Return Me._code
    End Get
    Set
      If (String.Equals(Me._code, value) = false) Then
        Me.SendPropertyChanging
        Me._code = value
        Me.SendPropertyChanged("code")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_utilisation", DbType:="TinyInt NOT NULL")>  _
  Public Property utilisation() As Byte
    Get
      Return Me._utilisation
    End Get
    Set
      If ((Me._utilisation = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._utilisation = value
        Me.SendPropertyChanged("utilisation")
      End If
    End Set
  End Property
  
  ''' <summary>
  ''' Joins this id to EtiqCtrl.idEtiq; the set holds the many side of that relation.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="Etiq_EtiqCtrl", Storage:="_EtiqCtrls", ThisKey:="id", OtherKey:="idEtiq")>  _
  Public Property EtiqCtrls() As EntitySet(Of EtiqCtrl)
    Get
      Return Me._EtiqCtrls
    End Get
    Set
      ' Assign replaces the contents of the existing set instead of swapping the object, so the
      ' set keeps its attach/detach callbacks.
      Me._EtiqCtrls.Assign(value)
    End Set
  End Property
  
  ''' <summary>
  ''' Foreign-key side of EtiqFormat_Etiq. Setting it updates idFormat and the format's Etiqs
  ''' collection together.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="EtiqFormat_Etiq", Storage:="_EtiqFormat", ThisKey:="idFormat", OtherKey:="id", IsForeignKey:=true)>  _
  Public Property EtiqFormat() As EtiqFormat
    Get
      Return Me._EtiqFormat.Entity
    End Get
    Set
      Dim previousValue As EtiqFormat = Me._EtiqFormat.Entity
      ' The setter proceeds when the format differs, or when the reference has never been loaded
      ' or assigned. In the second case, assigning Nothing to a fresh Etiq still marks the
      ' reference as assigned.
      If ((Object.Equals(previousValue, value) = false)  _
                  OrElse (Me._EtiqFormat.HasLoadedOrAssignedValue = false)) Then
        Me.SendPropertyChanging
        ' The reference is cleared before removing this Etiq from the old format's set. Remove
        ' calls that format's detach_Etiqs, which sets EtiqFormat back to Nothing. That nested
        ' call finds previousValue Nothing, equal to Nothing, with a value already assigned, so it
        ' exits without looping.
        If (Not (previousValue) Is Nothing) Then
          Me._EtiqFormat.Entity = Nothing
          previousValue.Etiqs.Remove(Me)
        End If
        Me._EtiqFormat.Entity = value
        If (Not (value) Is Nothing) Then
          ' Add calls the new format's attach_Etiqs, which assigns this same format again. Entity
          ' already equals value and is assigned, so the nested call does nothing.
          value.Etiqs.Add(Me)
          ' The key is copied from the format at this moment; for a format not yet inserted, this
          ' is its current id, typically 0.
          Me._idFormat = value.id
        Else
          ' CType(Nothing, Integer) is 0, so clearing the format leaves idFormat at 0.
          Me._idFormat = CType(Nothing,Integer)
        End If
        Me.SendPropertyChanged("EtiqFormat")
      End If
    End Set
  End Property
  
  Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
  
  Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
  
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
  
  ''' <summary>
  ''' Runs when an EtiqCtrl is added to EtiqCtrls. It announces a change on this Etiq, then points
  ''' the child's Etiq reference at this Etiq so both sides agree.
  ''' </summary>
  Private Sub attach_EtiqCtrls(ByVal entity As EtiqCtrl)
    Me.SendPropertyChanging
    entity.Etiq = Me
  End Sub
  
  ''' <summary>
  ''' Runs when an EtiqCtrl is removed from EtiqCtrls and clears the child's Etiq reference.
  ''' </summary>
  Private Sub detach_EtiqCtrls(ByVal entity As EtiqCtrl)
    Me.SendPropertyChanging
    entity.Etiq = Nothing
  End Sub
End Class

''' <summary>
''' Row of dbo.EtiqFormat; the parent side of EtiqFormat_Etiq.
''' </summary>
<Global.System.Data.Linq.Mapping.TableAttribute(Name:="dbo.EtiqFormat")>  _
Public Class EtiqFormat
  Implements System.ComponentModel.INotifyPropertyChanging, System.ComponentModel.INotifyPropertyChanged
  
  Private Shared emptyChangingEventArgs As PropertyChangingEventArgs = New PropertyChangingEventArgs(String.Empty)
  
  Private _id As Integer
  
  Private _nom As String
  
  ''' <summary>
  ''' Non-nullable bit; False is the default for a new instance.
  ''' </summary>
  Private _isDefault As Boolean
  
  ''' <summary>
  ''' Mapped to Decimal(19,2) NOT NULL, like the other size and spacing columns below.
  ''' </summary>
  Private _width As Decimal
  
  Private _height As Decimal
  
  Private _spaceWidth As Decimal
  
  Private _spaceHeight As Decimal
  
  Private _topSpace As Decimal
  
  Private _leftSpace As Decimal
  
  ''' <summary>
  ''' Integer column; like nbCol, it is 0 on a new instance until set.
  ''' </summary>
  Private _nbRow As Integer
  
  Private _nbCol As Integer
  
  ''' <summary>
  ''' Nullable bit, so it has three states: Nothing, True and False. A change between Nothing and
  ''' False still raises the change events.
  ''' </summary>
  Private _usePrinter As System.Nullable(Of Boolean)
  
  ''' <summary>
  ''' Nullable VarChar(100); Nothing and an empty string compare as different here.
  ''' </summary>
  Private _PrinterName As String
  
  Private _printSeparatePages As System.Nullable(Of Boolean)
  
  ''' <summary>
  ''' Etiq rows whose idFormat matches this id, created in the constructor so it is never Nothing.
  ''' </summary>
  Private _Etiqs As EntitySet(Of Etiq)
  
  Public Sub New()
    MyBase.New
    ' The callbacks keep each Etiq's EtiqFormat reference and idFormat in step when items are
    ' added to or removed from this set.
    Me._Etiqs = New EntitySet(Of Etiq)(AddressOf Me.attach_Etiqs, AddressOf Me.detach_Etiqs)
  End Sub
  
  ''' <summary>
  ''' Database-generated identity key. Until it is inserted, an unsaved format reports 0, which is
  ''' what an Etiq copies into idFormat when linked to it.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_id", AutoSync:=AutoSync.OnInsert, DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=true, IsDbGenerated:=true)>  _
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
  
  ''' <summary>
  ''' Mapped as a non-nullable 32-character column.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nom", DbType:="VarChar(32) NOT NULL", CanBeNull:=false)>  _
  Public Property nom() As String
    Get
      Return Me._nom
    End Get
    Set
      If (String.Equals(Me._nom, value) = false) Then
        Me.SendPropertyChanging
        Me._nom = value
        Me.SendPropertyChanged("nom")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_isDefault", DbType:="Bit NOT NULL")>  _
  Public Property isDefault() As Boolean
    Get
      Return Me._isDefault
    End Get
    Set
      If ((Me._isDefault = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._isDefault = value
        Me.SendPropertyChanged("isDefault")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_width", DbType:="Decimal(19,2) NOT NULL")>  _
  Public Property width() As Decimal
    Get
      Return Me._width
    End Get
    Set
      If ((Me._width = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._width = value
        Me.SendPropertyChanged("width")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_height", DbType:="Decimal(19,2) NOT NULL")>  _
  Public Property height() As Decimal
    Get
      Return Me._height
    End Get
    Set
      If ((Me._height = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._height = value
        Me.SendPropertyChanged("height")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_spaceWidth", DbType:="Decimal(19,2) NOT NULL")>  _
  Public Property spaceWidth() As Decimal
    Get
      Return Me._spaceWidth
    End Get
    Set
      If ((Me._spaceWidth = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._spaceWidth = value
        Me.SendPropertyChanged("spaceWidth")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_spaceHeight", DbType:="Decimal(19,2) NOT NULL")>  _
  Public Property spaceHeight() As Decimal
    Get
      Return Me._spaceHeight
    End Get
    Set
      If ((Me._spaceHeight = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._spaceHeight = value
        Me.SendPropertyChanged("spaceHeight")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_topSpace", DbType:="Decimal(19,2) NOT NULL")>  _
  Public Property topSpace() As Decimal
    Get
      Return Me._topSpace
    End Get
    Set
      If ((Me._topSpace = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._topSpace = value
        Me.SendPropertyChanged("topSpace")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_leftSpace", DbType:="Decimal(19,2) NOT NULL")>  _
  Public Property leftSpace() As Decimal
    Get
      Return Me._leftSpace
    End Get
    Set
      If ((Me._leftSpace = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._leftSpace = value
        Me.SendPropertyChanged("leftSpace")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nbRow", DbType:="Int NOT NULL")>  _
  Public Property nbRow() As Integer
    Get
      Return Me._nbRow
    End Get
    Set
      If ((Me._nbRow = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._nbRow = value
        Me.SendPropertyChanged("nbRow")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_nbCol", DbType:="Int NOT NULL")>  _
  Public Property nbCol() As Integer
    Get
      Return Me._nbCol
    End Get
    Set
      If ((Me._nbCol = value)  _
                  = false) Then
        Me.SendPropertyChanging
        Me._nbCol = value
        Me.SendPropertyChanged("nbCol")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_usePrinter", DbType:="Bit")>  _
  Public Property usePrinter() As System.Nullable(Of Boolean)
    Get
      Return Me._usePrinter
    End Get
    Set
      If (Me._usePrinter.Equals(value) = false) Then
        Me.SendPropertyChanging
        Me._usePrinter = value
        Me.SendPropertyChanged("usePrinter")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_PrinterName", DbType:="VarChar(100)")>  _
  Public Property PrinterName() As String
    Get
      Return Me._PrinterName
    End Get
    Set
      If (String.Equals(Me._PrinterName, value) = false) Then
        Me.SendPropertyChanging
        Me._PrinterName = value
        Me.SendPropertyChanged("PrinterName")
      End If
    End Set
  End Property
  
  <Global.System.Data.Linq.Mapping.ColumnAttribute(Storage:="_printSeparatePages", DbType:="Bit")>  _
  Public Property printSeparatePages() As System.Nullable(Of Boolean)
    Get
      Return Me._printSeparatePages
    End Get
    Set
      If (Me._printSeparatePages.Equals(value) = false) Then
        Me.SendPropertyChanging
        Me._printSeparatePages = value
        Me.SendPropertyChanged("printSeparatePages")
      End If
    End Set
  End Property
  
  ''' <summary>
  ''' Inverse of Etiq.EtiqFormat; the shared association name EtiqFormat_Etiq ties the two
  ''' properties to one relation.
  ''' </summary>
  <Global.System.Data.Linq.Mapping.AssociationAttribute(Name:="EtiqFormat_Etiq", Storage:="_Etiqs", ThisKey:="id", OtherKey:="idFormat")>  _
  Public Property Etiqs() As EntitySet(Of Etiq)
    Get
      Return Me._Etiqs
    End Get
    Set
      ' Assign fills the existing set, so the attach/detach callbacks created in the constructor
      ' still apply.
      Me._Etiqs.Assign(value)
    End Set
  End Property
  
  Public Event PropertyChanging As PropertyChangingEventHandler Implements System.ComponentModel.INotifyPropertyChanging.PropertyChanging
  
  Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
  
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
  
  ''' <summary>
  ''' Runs when an Etiq is added to Etiqs. Assigning the Etiq's EtiqFormat runs that setter, which
  ''' also sets the Etiq's idFormat to this format's id.
  ''' </summary>
  Private Sub attach_Etiqs(ByVal entity As Etiq)
    Me.SendPropertyChanging
    entity.EtiqFormat = Me
  End Sub
  
  ''' <summary>
  ''' Runs when an Etiq is removed from Etiqs. Clearing the reference through the Etiq setter also
  ''' resets its idFormat to 0.
  ''' </summary>
  Private Sub detach_Etiqs(ByVal entity As Etiq)
    Me.SendPropertyChanging
    entity.EtiqFormat = Nothing
  End Sub
End Class
