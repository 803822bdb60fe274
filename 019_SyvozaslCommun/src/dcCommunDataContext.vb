' Gives typed LINQ to SQL access to the Detail database. Each constructor opens a DataContext
' either from the connection string in application settings or from a string or connection the
' caller supplies. Unless a caller passes its own mapping source, every instance shares one
' attribute-based mapping. Each table property returns GetTable for one entity type. Four
' functions call stored procedures through ExecuteMethodCall, which takes the procedure name and
' parameter types from the attributes on the calling method. Output parameters are copied back by
' position, and each function returns the procedure's integer return value.
Option Strict Off
Option Explicit On

Imports System.Data.Linq
Imports System.Data.Linq.Mapping
Imports System.ComponentModel
Imports System.Reflection

<Global.System.Data.Linq.Mapping.DatabaseAttribute(Name:="Detail")> _
Public Class dcCommunDataContext
    Inherits System.Data.Linq.DataContext

    ''' <summary>
    ''' A single AttributeMappingSource shared by all instances, so the model built from the Table,
    ''' Column, Association and Function attributes can be reused instead of rebuilt for each
    ''' context.
    ''' </summary>
    Private Shared mappingSource As MappingSource = New AttributeMappingSource()

    Public Sub New()
        ' Takes the connection string from the DetailConnectionString entry of the project
        ' settings.
        MyBase.New(My.MySettings.Default.DetailConnectionString, mappingSource)
    End Sub

    Public Sub New(ByVal connection As String)
        MyBase.New(connection, mappingSource)
    End Sub

    Public Sub New(ByVal connection As IDbConnection)
        MyBase.New(connection, mappingSource)
    End Sub

    ''' <summary>
    ''' This overload and the next replace the shared mapping source with the one the caller passes.
    ''' </summary>
    Public Sub New(ByVal connection As String, ByVal mappingSource As MappingSource)
        MyBase.New(connection, mappingSource)
    End Sub

    Public Sub New(ByVal connection As IDbConnection, ByVal mappingSource As MappingSource)
        MyBase.New(connection, mappingSource)
    End Sub

    Public ReadOnly Property Articles() As Table(Of Article)
        Get
            ' GetTable returns this context's table for the type. Queries on it are translated to
            ' SQL and run only when enumerated or submitted.
            Return Me.GetTable(Of Article)()
        End Get
    End Property

    Public ReadOnly Property Options() As Table(Of [Option])
        Get
            Return Me.GetTable(Of [Option])()
        End Get
    End Property

    Public ReadOnly Property MentionFacture() As Table(Of MentionFacture)
        Get
            Return Me.GetTable(Of MentionFacture)()
        End Get
    End Property

    Public ReadOnly Property TVA() As Table(Of TVA)
        Get
            Return Me.GetTable(Of TVA)()
        End Get
    End Property

    Public ReadOnly Property Message() As Table(Of Message)
        Get
            Return Me.GetTable(Of Message)()
        End Get
    End Property

    Public ReadOnly Property Categorie() As Table(Of Categorie)
        Get
            Return Me.GetTable(Of Categorie)()
        End Get
    End Property

    Public ReadOnly Property ImageStorages() As Table(Of ImageStorage)
        Get
            Return Me.GetTable(Of ImageStorage)()
        End Get
    End Property

    Public ReadOnly Property Postes() As Table(Of Poste)
        Get
            Return Me.GetTable(Of Poste)()
        End Get
    End Property

    Public ReadOnly Property CategMonoArt() As Table(Of CategMonoArt)
        Get
            Return Me.GetTable(Of CategMonoArt)()
        End Get
    End Property

    Public ReadOnly Property Colis() As Table(Of Coli)
        Get
            Return Me.GetTable(Of Coli)()
        End Get
    End Property

    Public ReadOnly Property Versions() As Table(Of Version)
        Get
            Return Me.GetTable(Of Version)()
        End Get
    End Property

    Public ReadOnly Property FournMag() As Table(Of FournMag)
        Get
            Return Me.GetTable(Of FournMag)()
        End Get
    End Property

    Public ReadOnly Property CodePostal() As Table(Of CodePostal)
        Get
            Return Me.GetTable(Of CodePostal)()
        End Get
    End Property

    Public ReadOnly Property Model() As Table(Of Model)
        Get
            Return Me.GetTable(Of Model)()
        End Get
    End Property

    <Global.System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.SetCaisseOpt")> _
    Public Function SetCaisseOpt(<Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idMag As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal options As System.Nullable(Of Integer)) As Integer
        ' GetCurrentMethod hands ExecuteMethodCall this function's own MethodInfo, so the Function
        ' and Parameter attributes above pick the procedure and the SQL types. The arguments must
        ' follow the declared parameter order.
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), idMag, options)
        ' ReturnValue carries the procedure's return value, converted to Integer.
        Return CType(result.ReturnValue, Integer)
    End Function

    <Global.System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.AddArticle")> _
    Public Function AddArticle(<Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="BigInt")> ByVal idArt As System.Nullable(Of Long), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idMod As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idCoul As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idTail As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idLong As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Decimal(19,2)")> ByVal dernierPA As System.Nullable(Of Decimal), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Decimal(19,2)")> ByVal pv As System.Nullable(Of Decimal), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Decimal(19,2)")> ByVal pvs As System.Nullable(Of Decimal), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="VarChar(15)")> ByVal codeB As String, <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Decimal(19,2)")> ByVal pam As System.Nullable(Of Decimal), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="BigInt")> ByRef id As System.Nullable(Of Long)) As Integer
        ' id is declared ByRef, so it is sent to the procedure and also read back. It is the
        ' eleventh argument, zero-based index 10, and its output replaces the caller's variable.
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), idArt, idMod, idCoul, idTail, idLong, dernierPA, pv, pvs, codeB, pam, id)
        id = CType(result.GetParameterValue(10), System.Nullable(Of Long))
        Return CType(result.ReturnValue, Integer)
    End Function

    <Global.System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.GetCategCoulTail")> _
    Public Function GetCategCoulTail(<Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByVal idCat As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByRef idCoul As System.Nullable(Of Integer), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="Int")> ByRef iDTail As System.Nullable(Of Integer)) As Integer
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), idCat, idCoul, iDTail)
        ' Indexes 1 and 2 match idCoul and iDTail in the parameter list, with idCat at 0.
        ' Reordering the parameters would read the wrong outputs.
        idCoul = CType(result.GetParameterValue(1), System.Nullable(Of Integer))
        iDTail = CType(result.GetParameterValue(2), System.Nullable(Of Integer))
        Return CType(result.ReturnValue, Integer)
    End Function

    <Global.System.Data.Linq.Mapping.FunctionAttribute(Name:="dbo.UpdateEAN")> _
    Public Function UpdateEAN(<Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="BigInt")> ByVal id As System.Nullable(Of Long), <Global.System.Data.Linq.Mapping.ParameterAttribute(DbType:="VarChar(15)")> ByVal code As String) As Integer
        ' Sends the article key and the code, typed VarChar(15), to dbo.UpdateEAN. Only the return
        ' value comes back.
        Dim result As IExecuteResult = Me.ExecuteMethodCall(Me, CType(MethodInfo.GetCurrentMethod, MethodInfo), id, code)
        Return CType(result.ReturnValue, Integer)
    End Function

End Class
