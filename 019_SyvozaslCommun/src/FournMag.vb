Imports System.Data.Linq
Imports System.Data.Linq.Mapping

''' <summary>
''' Maps dbo.FournMag (suppliers, shops and clients, told apart by type: see MFTypes) for
''' dcCommunDataContext. Only the columns the code reads are mapped.
''' </summary>
<Table(Name:="dbo.FournMag")>
Public Class FournMag

    ''' <summary>
    ''' Each set backs one association and is filled by LINQ to SQL through the Storage name, not
    ''' through the property setter.
    ''' </summary>
    Private _Model As EntitySet(Of Model)
    Private _Poste As EntitySet(Of Poste)

    Public Sub New()
        ' The two lambdas run when a row is added to or removed from the set: adding a Model
        ' points its FournMag at this row, and removing it sets that reference to Nothing, so both
        ' sides of the link stay in step.
        _Model = New EntitySet(Of Model)(Sub(m) m.FournMag = Me, Sub(m) m.FournMag = Nothing)
        _Poste = New EntitySet(Of Poste)(Sub(p) p.FournMag = Me, Sub(p) p.FournMag = Nothing)
    End Sub

    ''' <summary>
    ''' IsDbGenerated means LINQ to SQL leaves id out of the INSERT and reads the identity value
    ''' back after the row is saved.
    ''' </summary>
    <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
    Public Property id As Integer

    ''' <summary>
    ''' Holds an MFTypes value: 1 supplier, 2 shop, 3 client.
    ''' </summary>
    <Column(DbType:="TinyInt NOT NULL")>
    Public Property type As Byte

    <Column(DbType:="VarChar(32) NOT NULL")>
    Public Property raison_sociale As String

    <Column(DbType:="VarChar(5)")>
    Public Property initiales As String

    <Column(DbType:="VarChar(50)")>
    Public Property groupe As String

    <Column(DbType:="Int NOT NULL")>
    Public Property idMentionFacture As Integer

    <Column(DbType:="VarChar(20)")>
    Public Property pays As String

    <Column(DbType:="VarChar(255)")>
    Public Property observations As String

    <Column(DbType:="VarChar(20)")>
    Public Property compteAuxiliaire As String

    <Column(DbType:="VarChar(50)")>
    Public Property libelleCompta As String

    <Column(DbType:="Int NOT NULL")>
    Public Property magOptions As Integer

    ''' <summary>
    ''' Models whose idFourn equals this row's id.
    ''' </summary>
    <Association(Name:="FournMag_Model", Storage:="_Model", ThisKey:="id", OtherKey:="idFourn")>
    Public Property Model As EntitySet(Of Model)
        Get
            Return _Model
        End Get
        Set(value As EntitySet(Of Model))
            ' Assign copies the given items into the existing set rather than replacing it, so the
            ' add/remove actions of the constructor still run and the field stays bound to the
            ' association.
            _Model.Assign(value)
        End Set
    End Property

    ''' <summary>
    ''' Postes whose idMag equals this row's id.
    ''' </summary>
    <Association(Name:="FournMag_Poste", Storage:="_Poste", ThisKey:="id", OtherKey:="idMag")>
    Public Property Poste As EntitySet(Of Poste)
        Get
            Return _Poste
        End Get
        Set(value As EntitySet(Of Poste))
            _Poste.Assign(value)
        End Set
    End Property

End Class

Namespace EMultiList

    ''' <summary>
    ''' Maps dbo.FournMag for dcMultiListDataContext: the names listed by the multiple selection
    ''' forms, and the filter rows that point at them.
    ''' </summary>
    <Table(Name:="dbo.FournMag")>
    Public Class FournMag

        ''' <summary>
        ''' Same pattern as the other mapping: each set keeps its rows' FournMag reference in step
        ''' through the constructor's lambdas.
        ''' </summary>
        Private _FilterClis As EntitySet(Of FilterCli)
        Private _FilterMags As EntitySet(Of FilterMag)
        Private _magSel_Mags As EntitySet(Of magSel_Mag)

        Public Sub New()
            _FilterClis = New EntitySet(Of FilterCli)(Sub(f) f.FournMag = Me, Sub(f) f.FournMag = Nothing)
            _FilterMags = New EntitySet(Of FilterMag)(Sub(f) f.FournMag = Me, Sub(f) f.FournMag = Nothing)
            _magSel_Mags = New EntitySet(Of magSel_Mag)(Sub(f) f.FournMag = Me, Sub(f) f.FournMag = Nothing)
        End Sub

        ''' <summary>
        ''' Unlike the other mapping, id is not marked database-generated here, so an insert through
        ''' this context has to give it.
        ''' </summary>
        <Column(DbType:="Int NOT NULL", IsPrimaryKey:=True)>
        Public Property id As Integer

        <Column(DbType:="TinyInt NOT NULL")>
        Public Property type As Byte

        <Column(DbType:="VarChar(32) NOT NULL")>
        Public Property raison_sociale As String

        ''' <summary>
        ''' Filter rows whose own id column equals this row's id.
        ''' </summary>
        <Association(Name:="FournMag_FilterCli", Storage:="_FilterClis", ThisKey:="id", OtherKey:="id")>
        Public Property FilterClis As EntitySet(Of FilterCli)
            Get
                Return _FilterClis
            End Get
            Set(value As EntitySet(Of FilterCli))
                _FilterClis.Assign(value)
            End Set
        End Property

        <Association(Name:="FournMag_FilterMag", Storage:="_FilterMags", ThisKey:="id", OtherKey:="id")>
        Public Property FilterMags As EntitySet(Of FilterMag)
            Get
                Return _FilterMags
            End Get
            Set(value As EntitySet(Of FilterMag))
                _FilterMags.Assign(value)
            End Set
        End Property

        ''' <summary>
        ''' Shop-selection rows whose idMag equals this row's id.
        ''' </summary>
        <Association(Name:="FournMag_magSel_Mag", Storage:="_magSel_Mags", ThisKey:="id", OtherKey:="idMag")>
        Public Property magSel_Mags As EntitySet(Of magSel_Mag)
            Get
                Return _magSel_Mags
            End Get
            Set(value As EntitySet(Of magSel_Mag))
                _magSel_Mags.Assign(value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Maps dbo.frItem, which dcMultiListDataContext exposes as frItems.
    ''' </summary>
    <Table(Name:="dbo.frItem")>
    Public Class frItem
        ''' <summary>
        ''' Only the key is mapped.
        ''' </summary>
        <Column(DbType:="Int NOT NULL", IsPrimaryKey:=True)>
        Public Property id As Integer
    End Class

End Namespace
