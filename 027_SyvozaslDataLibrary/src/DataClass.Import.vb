Imports C1.Data.SchemaObjects

''' <summary>
''' Data sets of the importers (031 ImpObj, 004 Import_150_50): the category tables the category
''' importer fills (with the links of a category to its range and grid, CatGam/CatGri, which
''' 031 cImportCatDataSet adds), and the tills a partial till import replaces. The relations hand the real id of
''' a new category, range, grid, colour or size to the rows that hold its temporary id.
''' </summary>
Partial Public Class DataClass

    ''' <summary>
    ''' GetDataSetDef's reflection loop finds this function because it is a non-public instance
    ''' method whose name ends in "DataSetDef". It must keep taking a single String, because the
    ''' loop invokes it with exactly one argument.
    ''' </summary>
    Friend Function ImportDataSetDef(name As String) As DataSetDef
        Select Case name
            Case "DSImportCat2"
                ' Views keyed "id" that also pass "id" as identity column get database-generated
                ' ids for new rows. The link tables (CatGam, GamCoul, CatGri, GriTail) and
                ' ImportCoul/ImportTail have composite keys and no identity. ImportGam and
                ' ImportGri are left joins, so a range or grid not linked to any category still
                ' appears, with idCat null.
                Dim d As DataSetDef = DS(name,
                    TV("ImportCat", "SELECT id, nom, IdTva AS idTVA, pos FROM Categorie", "Categorie", "id", "id"),
                    TV("ImportSCat", "SELECT id, nom AS nomSCat, idCat, pos AS posSCat, idCat AS idCat_Imp FROM SousCategorie", "SousCategorie", "id", "id"),
                    TV("ImportGam", "SELECT Gamme.id, Cat_Gam.idCat, Gamme.nom FROM Gamme LEFT OUTER JOIN Cat_Gam ON Cat_Gam.idGam = Gamme.id", "Gamme", "id", "id"),
                    TV("CatGam", "SELECT idCat, idGam FROM Cat_Gam", "Cat_Gam", "idCat,idGam"),
                    TV("Coul", "SELECT id, nom FROM couleur", "couleur", "id", "id"),
                    TV("ImportCoul", "SELECT pos, idCat, id FROM ImportCoul", "ImportCoul", "pos,idCat"),
                    TV("GamCoul", "SELECT idGam, idCoul FROM gam_coul", "gam_coul", "idGam,idCoul"),
                    TV("ImportGri", "SELECT Grille.id, Cat_Gri.idCat, Grille.nom FROM Grille LEFT OUTER JOIN Cat_Gri ON Cat_Gri.idGri = Grille.id", "Grille", "id", "id"),
                    TV("CatGri", "SELECT idCat, idGri FROM Cat_Gri", "Cat_Gri", "idCat,idGri"),
                    TV("Tail", "SELECT id, nom FROM Taille", "Taille", "id", "id"),
                    TV("ImportTail", "SELECT pos, idCat, id FROM ImportTail", "ImportTail", "pos,idCat"),
                    TV("GriTail", "SELECT idGri, idTail, rang FROM Gri_Tail", "Gri_Tail", "idGri,idTail"))
                ' Each triple is parent view, child view, child column. The 15 triples all join on
                ' the parent's "id", e.g. Coul.id to ImportCoul.id, where ImportCoul's own id
                ' column holds the colour id.
                For Each r In New String()() {
                        New String() {"ImportCat", "ImportSCat", "idCat"}, New String() {"ImportCat", "ImportGam", "idCat"},
                        New String() {"ImportCat", "ImportCoul", "idCat"}, New String() {"ImportCat", "ImportGri", "idCat"},
                        New String() {"ImportCat", "ImportTail", "idCat"}, New String() {"ImportGam", "GamCoul", "idGam"},
                        New String() {"Coul", "ImportCoul", "id"}, New String() {"Coul", "GamCoul", "idCoul"},
                        New String() {"ImportGri", "GriTail", "idGri"}, New String() {"Tail", "ImportTail", "id"},
                        New String() {"Tail", "GriTail", "idTail"}, New String() {"ImportCat", "CatGam", "idCat"},
                        New String() {"ImportGam", "CatGam", "idGam"}, New String() {"ImportCat", "CatGri", "idCat"},
                        New String() {"ImportGri", "CatGri", "idGri"}}
                    ' The name joins the three parts, e.g. "ImportCat_ImportSCat_idCat". No two
                    ' triples are equal, so every relation name is distinct.
                    d.Relations.Add(New RelationDef With {.Name = r(0) & "_" & r(1) & "_" & r(2), .ParentTableView = r(0), .ChildTableView = r(1),
                                                          .ParentColumns = New String() {"id"}, .ChildColumns = New String() {r(2)}})
                Next
                ' d is built by DS with an empty Relations list, which is why the loop above can
                ' Add to it directly.
                Return d
            ' The till view has no update table or identity column, so Update writes nothing back
            ' through this data set.
            Case "DSImportCaisse"
                Return DS(name, TV("Caisse", "SELECT id, idMag, [date] FROM Caisse", Nothing, "id"))
            ' Nothing tells GetDataSetDef to keep searching the other area functions.
            Case Else
                Return Nothing
        End Select
    End Function

End Class
