Imports System.Data.Linq
Imports System.Data.Linq.Mapping

''' <summary>
''' Maps dbo.FournMag (suppliers, shops and clients, told apart by type) for dcFidelDataContext:
''' the shop a loyalty card belongs to. Only the columns this part reads are mapped.
''' </summary>
<Table(Name:="dbo.FournMag")>
Public Class FournMag

    Private _CarteFidel As EntitySet(Of CarteFidel)

    Public Sub New()
        _CarteFidel = New EntitySet(Of CarteFidel)(Sub(c) c.FournMag = Me, Sub(c) c.FournMag = Nothing)
    End Sub

    <Column(DbType:="Int NOT NULL IDENTITY", IsPrimaryKey:=True, IsDbGenerated:=True)>
    Public Property id As Integer

    <Column(DbType:="TinyInt NOT NULL")>
    Public Property type As Byte

    <Column(DbType:="VarChar(32) NOT NULL", CanBeNull:=False)>
    Public Property raison_sociale As String

    <Column(DbType:="VarChar(20)")>
    Public Property pays As String

    <Association(Name:="FournMag_CarteFidel", Storage:="_CarteFidel", ThisKey:="id", OtherKey:="idMag")>
    Public Property CarteFidel As EntitySet(Of CarteFidel)
        Get
            Return _CarteFidel
        End Get
        Set(value As EntitySet(Of CarteFidel))
            _CarteFidel.Assign(value)
        End Set
    End Property
End Class

''' <summary>
''' Maps dbo.FidElite_CarteFidel, the card table of the external loyalty module "FidElite"
''' (see cModuleExtFidel). The program names the table in its data context but never reads it.
''' </summary>
<Table(Name:="dbo.FidElite_CarteFidel")>
Public Class FidElite_CarteFidel

    <Column(DbType:="Int NOT NULL", IsPrimaryKey:=True)>
    Public Property id As Integer
End Class
