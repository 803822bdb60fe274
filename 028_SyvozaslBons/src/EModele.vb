Imports System.Data.Linq.Mapping

Namespace EBons

    ' The reference tables a model is made from (categories, size grids, colour ranges, criteria).

    <Table(Name:="dbo.SousCategorie")>
    Public Class SousCategorie
        ''' <summary>
        ''' IsDbGenerated makes LINQ to SQL leave id out of the INSERT and read the generated value
        ''' back after SubmitChanges.
        ''' </summary>
        <Column(IsPrimaryKey:=True, IsDbGenerated:=True, DbType:="Int NOT NULL IDENTITY")> Public Property id As Integer
        <Column(DbType:="VarChar(50) NOT NULL")> Public Property nom As String
        ''' <summary>
        ''' idCat ties a sub-category to its category. No association is declared, so queries must
        ''' join on it explicitly.
        ''' </summary>
        <Column(DbType:="Int NOT NULL")> Public Property idCat As Integer
    End Class

    <Table(Name:="dbo.Grille")>
    Public Class Grille
        ''' <summary>
        ''' Like SousCategorie.id, this id is left out of inserts and filled by the database.
        ''' </summary>
        <Column(IsPrimaryKey:=True, IsDbGenerated:=True, DbType:="Int NOT NULL IDENTITY")> Public Property id As Integer
        <Column(DbType:="VarChar(50) NOT NULL")> Public Property nom As String
    End Class

    ''' <summary>
    ''' Both columns form the key, so each category and grid pair can appear once. Neither is
    ''' generated, so both ids must be set before insert.
    ''' </summary>
    <Table(Name:="dbo.Cat_Gri")>
    Public Class Cat_Gri
        <Column(IsPrimaryKey:=True, DbType:="Int NOT NULL")> Public Property idCat As Integer
        <Column(IsPrimaryKey:=True, DbType:="Int NOT NULL")> Public Property idGri As Integer
    End Class

    <Table(Name:="dbo.Gri_Tail")>
    Public Class Gri_Tail
        <Column(IsPrimaryKey:=True, DbType:="Int NOT NULL")> Public Property idGri As Integer
        <Column(IsPrimaryKey:=True, DbType:="Int NOT NULL")> Public Property idTail As Integer
        ''' <summary>
        ''' rang is nullable because the column allows NULL; a size may have no rank in its grid.
        ''' </summary>
        <Column(DbType:="Int")> Public Property rang As Integer?
    End Class

    <Table(Name:="dbo.Cat_Gam")>
    Public Class Cat_Gam
        <Column(IsPrimaryKey:=True, DbType:="Int NOT NULL")> Public Property idCat As Integer
        <Column(IsPrimaryKey:=True, DbType:="Int NOT NULL")> Public Property idGam As Integer
    End Class

    ''' <summary>
    ''' The table name is lower case here, as in the DataClass queries.
    ''' </summary>
    <Table(Name:="dbo.gam_coul")>
    Public Class gam_coul
        <Column(IsPrimaryKey:=True, DbType:="Int NOT NULL")> Public Property idGam As Integer
        <Column(IsPrimaryKey:=True, DbType:="Int NOT NULL")> Public Property idCoul As Integer
    End Class

    <Table(Name:="dbo.Critere")>
    Public Class Critere
        <Column(IsPrimaryKey:=True, IsDbGenerated:=True, DbType:="Int NOT NULL IDENTITY")> Public Property id As Integer
        ''' <summary>
        ''' nom allows 30 characters, against 50 for SousCategorie and Grille.
        ''' </summary>
        <Column(DbType:="VarChar(30) NOT NULL")> Public Property nom As String
    End Class

    ''' <summary>
    ''' Mod_Crit links a model to a criterion. Its composite key allows each pair once, and both ids
    ''' must be set by the caller.
    ''' </summary>
    <Table(Name:="dbo.Mod_Crit")>
    Public Class Mod_Crit
        <Column(IsPrimaryKey:=True, DbType:="Int NOT NULL")> Public Property idMod As Integer
        <Column(IsPrimaryKey:=True, DbType:="Int NOT NULL")> Public Property idCrit As Integer
    End Class

End Namespace
