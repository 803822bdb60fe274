' Manages carriers, their price grids, the zones of each grid and weight thresholds, keeping the
' grids cached in memory and writing them through a data context. cTransportMgr loads every stored
' grid into a list of Tarif objects when constructed, and keeps that list in step with each add
' and delete it performs on the database. A Tarif holds zones, ascending thresholds and a price
' table with one row per zone and one column more than there are thresholds. Its editing methods
' change memory only, until SaveTarif writes zones and prices as XML and thresholds as a
' ';'-joined string. New zone ids come from one module-wide counter seeded from the highest stored
' id, which lets GetPrice find a grid from a zone id alone.
Imports Syvoza.Detail.dtCateg.Transport
Imports Syvoza.slConnect.defs
Imports Syvoza.slTools

Public Module Transport
    ''' <summary>
    ''' Last zone id handed out, shared by every Tarif. AddZone increments it before use, so zones
    ''' added before any cTransportMgr is constructed get ids starting at 1.
    ''' </summary>
    Private maxIdZone As Integer

    Public Class cTransportMgr
        ''' <summary>
        ''' In-memory copy of the stored grids. GetTarif and the other lookups read only this list,
        ''' which is why the add and delete methods update it alongside the database.
        ''' </summary>
        Private lstTarif As New List(Of Tarif)

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return lstTarif.Count = 0
            End Get
        End Property


        Public Sub New()
            ' The seed step below skips grids with no zones because Max over an empty list throws.
            LoadData()
            ' Seeds the shared zone counter from the highest zone id already stored.
            If IsEmpty Then maxIdZone = 0 Else maxIdZone = lstTarif.Max(Function(t) If(t.Zones.Count = 0, 0, t.maxTarifZone))
        End Sub

        ''' <summary>
        ''' Appends one Tarif per stored row without clearing the list first, so a second call lists
        ''' each grid twice.
        ''' </summary>
        Public Sub LoadData()
            Using dc As New dcTransportDataContext(gDBConfigMgr.cxString)
                For Each tt As TransportTarif In dc.TransportTarifs
                    lstTarif.Add(New Tarif(tt))
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Rejects a name used by any carrier and inserts the carrier. It reads t.id only after
        ''' SubmitChanges, to create the carrier's first grid. AddTarif's result goes unchecked,
        ''' since a brand-new carrier has no grid whose name could clash.
        ''' </summary>
        Public Function AddTransporteur(nomTransporteur As String, nomGrilleTarif As String) As TransportError
            Dim t As Transporteur
            Using dc As New dcTransportDataContext(gDBConfigMgr.cxString)
                If dc.Transporteurs.Any(Function(f) f.nom = nomTransporteur) Then Return TransportError.DuplicateTransporteur
                t = New Transporteur With {.nom = nomTransporteur}
                dc.Transporteurs.InsertOnSubmit(t)
                dc.SubmitChanges()
            End Using
            AddTarif(nomGrilleTarif, t.id)
            Return TransportError.NoError
        End Function

        ''' <summary>
        ''' The duplicate check covers every carrier, idT included, so renaming to the current name
        ''' returns DuplicateTransporteur. An unknown idT makes First throw.
        ''' </summary>
        Public Function RenameTransporteur(idT As Integer, newName As String) As TransportError
            Using dc As New dcTransportDataContext(gDBConfigMgr.cxString)
                If dc.Transporteurs.Any(Function(tr) tr.nom = newName) Then Return TransportError.DuplicateTransporteur
                dc.Transporteurs.First(Function(tr) tr.id = idT).nom = newName
                dc.SubmitChanges()
            End Using
            Return TransportError.NoError
        End Function

        ''' <summary>
        ''' Refuses when any client is assigned to a zone of any of the carrier's grids, taking
        ''' those zone ids from the cached grids. Otherwise it queues deletion of the grid rows and
        ''' the carrier row, drops the cached grids, and commits in one SubmitChanges.
        ''' </summary>
        Public Function DeleteTransporteur(idT As Integer) As TransportError
            Dim lstZones As New List(Of Integer)
            For Each g As Tarif In GetTarifsTransporteur(idT)
                lstZones.AddRange(g.ZonesId)
            Next
            Using dc As New dcTransportDataContext(gDBConfigMgr.cxString)
                If (From cl As Client In dc.Clients Where lstZones.Contains(cl.idZone) Select cl).Count <> 0 Then
                    Return TransportError.CannotDeleteTransporteur
                End If
                dc.TransportTarifs.DeleteAllOnSubmit((From f As TransportTarif In dc.TransportTarifs Where f.idTransporteur = idT))
                lstTarif.RemoveAll(Function(f) f.idT = idT)
                dc.Transporteurs.DeleteOnSubmit(dc.Transporteurs.First(Function(t) t.id = idT))
                dc.SubmitChanges()
            End Using
            Return TransportError.NoError
        End Function

        Public Function GetTransporteurList() As Dictionary(Of Integer, String)
            Using dc As New dcTransportDataContext(gDBConfigMgr.cxString)
                Return dc.Transporteurs.ToDictionary(Function(x) x.id, Function(y) y.nom)
            End Using
        End Function

        ''' <summary>
        ''' Returns -20, the value of DuplicateGrilleTarif, when this carrier already has a grid of
        ''' that name; the same name under another carrier is allowed. Otherwise it returns the id
        ''' assigned once SaveTarif has inserted the new grid.
        ''' </summary>
        Public Function AddTarif(nomGrilleTarif As String, idTransporteur As Integer) As Integer
            Using dc As New dcTransportDataContext(gDBConfigMgr.cxString)
                If dc.TransportTarifs.Any(Function(f) f.nom = nomGrilleTarif And f.idTransporteur = idTransporteur) Then
                    Return -20
                End If
            End Using

            Dim transportT As New Tarif(nomGrilleTarif, idTransporteur)
            transportT.SaveTarif()
            lstTarif.Add(transportT)
            Return transportT.id
        End Function

        ''' <summary>
        ''' With force False, it refuses to delete a carrier's only grid or a grid whose zones
        ''' clients use; force skips both checks. An unknown idG makes GetTarif throw before
        ''' anything is deleted.
        ''' </summary>
        Public Function DeleteTarif(idG As Integer, force As Boolean) As TransportError
            Dim t As Tarif = GetTarif(idG)
            If Not force Then
                If (GetTarifsTransporteur(t.idT).Count = 1) Then Return TransportError.LastGrilleTransporteur
                Using dc As New dcTransportDataContext(gDBConfigMgr.cxString)
                    If (From cl As Client In dc.Clients Where t.ZonesId.Contains(cl.idZone) Select cl).Count <> 0 Then
                        Return TransportError.CannotDeleteGrille
                    End If
                End Using
            End If
            Using dc As New dcTransportDataContext(gDBConfigMgr.cxString)
                dc.TransportTarifs.DeleteOnSubmit(dc.TransportTarifs.First(Function(f) f.id = idG))
                dc.SubmitChanges()
            End Using
            lstTarif.Remove(t)
            t = Nothing
            Return TransportError.NoError
        End Function

        Public Function GetTarif(idG As Integer) As Tarif
            Return lstTarif.First(Function(f) f.id = idG)
        End Function

        Public Function GetTarifsTransporteur(idT As Integer) As List(Of Tarif)
            Return lstTarif.Where(Function(f) f.idT = idT).ToList
        End Function

        ''' <summary>
        ''' Returns Nothing when no cached grid has that zone.
        ''' </summary>
        Public Function GetTarifFromZone(idZ As Integer) As Tarif
            Return lstTarif.Where(Function(g) g.ContainsZone(idZ)).FirstOrDefault()
        End Function

        Public Function GetZonesTarif(idG As Integer) As List(Of Zone)
            Return GetTarif(idG).Zones
        End Function

        ''' <summary>
        ''' A zero weight costs 0 without any lookup. Otherwise the first threshold strictly above
        ''' the weight picks the price at its index, and a weight at or above every threshold takes
        ''' the row's extra last entry. With thresholds 100 and 500 and row a, b, c: 50 gives a, 100
        ''' gives b, 600 gives c.
        ''' </summary>
        Public Function GetPrice(idZone As Integer, poids As Decimal) As Decimal
            If poids = 0 Then Return 0
            Dim g As Tarif = GetTarifFromZone(idZone)
            Dim lstPrix As List(Of Decimal) = g.GetPrices(idZone)
            Dim idx As Integer = 0
            For Each v As Decimal In g.Bornes
                If poids < v Then Return lstPrix(idx)
                idx += 1
            Next
            Return lstPrix(idx)
        End Function
    End Class

    ''' <summary>
    ''' One price grid. Zones and price rows share indexes, and every row holds Bornes.Count + 1
    ''' prices, one per weight band. An id of 0 marks a grid not yet inserted.
    ''' </summary>
    Public Class Tarif

        Private _id As Integer
        Public Property id As Integer
            Get
                Return _id
            End Get
            Set(value As Integer)
                _id = value
            End Set
        End Property

        Private _Nom As String
        Public Property Nom As String
            Get
                Return _Nom
            End Get
            Set(value As String)
                _Nom = value
            End Set
        End Property

        Public idT As Integer

        Private _zones As New List(Of Zone)
        Private _bornes As New List(Of Decimal)
        Private _prix As New List(Of List(Of Decimal))

        Public Sub New(tt As TransportTarif)
            LoadData(tt)
        End Sub

        ''' <summary>
        ''' The zone and price setters replace their lists and the threshold setter refills its
        ''' list, so the object mirrors the row.
        ''' </summary>
        Private Sub LoadData(tt As TransportTarif)
            id = tt.id
            Nom = tt.nom
            ZonesStr = tt.zones
            BornesStr = tt.bornes
            PrixStr = tt.prix
            idT = tt.idTransporteur
        End Sub


        ''' <summary>
        ''' AddZone runs with no thresholds, giving row [0]. AddBorne(100) then appends a 0, leaving
        ''' thresholds [100] and prices [[0, 0]]. Nothing is stored until SaveTarif.
        ''' </summary>
        Public Sub New(name As String, idTransporteur As Integer)
            Nom = name
            idT = idTransporteur
            AddZone("Zone 1")
            AddBorne(100)
        End Sub

        ''' <summary>
        ''' Inserts when id is 0 and otherwise overwrites the row with that id, rewriting all four
        ''' fields from memory. The id is read back after SubmitChanges, so a later save updates
        ''' instead of inserting again.
        ''' </summary>
        Public Sub SaveTarif()
            Dim t As TransportTarif
            Using dc As New dcTransportDataContext(gDBConfigMgr.cxString)
                If id = 0 Then
                    t = New TransportTarif
                    t.idTransporteur = idT
                    dc.TransportTarifs.InsertOnSubmit(t)
                Else
                    t = dc.TransportTarifs.First(Function(f) f.id = Me.id)
                End If
                t.nom = Nom
                t.zones = ZonesStr
                t.bornes = BornesStr
                t.prix = PrixStr
                dc.SubmitChanges()
                id = t.id

            End Using
        End Sub

        ''' <summary>
        ''' Discards unsaved in-memory edits by reparsing the stored row.
        ''' </summary>
        Public Sub ReloadTarif()
            Using dc As New dcTransportDataContext(gDBConfigMgr.cxString)
                Dim t As TransportTarif = dc.TransportTarifs.First(Function(f) f.id = Me.id)
                LoadData(t)
            End Using
        End Sub

        ''' <summary>
        ''' Queries the database on every read.
        ''' </summary>
        Public ReadOnly Property TransporterName As String
            Get
                Using dc As New dcTransportDataContext(gDBConfigMgr.cxString)
                    Return dc.Transporteurs.First(Function(f) f.id = idT).nom
                End Using
            End Get
        End Property

        ''' <summary>
        ''' The live list: edits through it are saved by SaveTarif, and callers must keep the price
        ''' rows aligned with it.
        ''' </summary>
        Public ReadOnly Property Zones As List(Of Zone)
            Get
                Return _zones
            End Get
        End Property

        ''' <summary>
        ''' A fresh list on each read; changing it leaves the grid untouched.
        ''' </summary>
        Public ReadOnly Property ZonesId As List(Of Integer)
            Get
                Return Zones.Select(Function(z) z.id).ToList
            End Get
        End Property

        Public Function ContainsZone(idZ As Integer) As Boolean
            Return _zones.Any(Function(z) z.id = idZ)
        End Function


        ''' <summary>
        ''' Setting replaces the list object, so references obtained earlier from Zones no longer
        ''' track this grid.
        ''' </summary>
        Public Property ZonesStr As String
            Get
                Dim xml As New Xml.Serialization.XmlSerializer(GetType(List(Of Zone)))
                Using output As New IO.StringWriter()
                    xml.Serialize(output, _zones)
                    Return output.ToString()
                End Using
            End Get
            Set(value As String)
                Dim xml As New Xml.Serialization.XmlSerializer(GetType(List(Of Zone)))
                Using input As New IO.StringReader(value)
                    _zones = DirectCast(xml.Deserialize(input), List(Of Zone))
                End Using
            End Set
        End Property

        ''' <summary>
        ''' Names must be unique only within this grid. The counter is bumped only after the
        ''' duplicate check passes. The new price row gets Bornes.Count + 1 zeros, for example [0,
        ''' 0, 0] with thresholds 100 and 500.
        ''' </summary>
        Public Function AddZone(name As String) As TransportError
            If _zones.Any(Function(f) f.Nom = name) Then
                Return TransportError.DuplicateZone
            End If
            maxIdZone += 1
            Dim z As New Zone()
            z.id = maxIdZone
            z.Nom = name
            _zones.Add(z)

            Dim tempList As New List(Of Decimal)

            For c As Integer = 0 To _bornes.Count
                tempList.Add(0)
            Next
            _prix.Add(tempList)
            Return TransportError.NoError
        End Function

        Public Function DeleteZone(indexZone As Integer) As TransportError
            Using dc As New dcTransportDataContext(gDBConfigMgr.cxString)
                ' The check covers only the zone at indexZone.
                ' Zone and price row are removed at the same index to stay aligned, and
                ' nothing is stored until SaveTarif.
                Dim zoneIds As New List(Of Integer) From {Zones(indexZone).id}
                If (From cl As Client In dc.Clients Where zoneIds.Contains(cl.idZone) Select cl).Count <> 0 Then
                    Return TransportError.CannotDeleteZone
                End If
            End Using
            Zones.RemoveAt(indexZone)
            _prix.RemoveAt(indexZone)
            Return TransportError.NoError
        End Function

        ''' <summary>
        ''' Rejects a newName already present, oldName included; an oldName not found makes First
        ''' throw.
        ''' </summary>
        Public Function RenameZone(oldName As String, newName As String) As TransportError
            If Zones.Any(Function(f) f.Nom = newName) Then Return TransportError.DuplicateZone
            Zones.First(Function(f) f.Nom = oldName).Nom = newName
            Return TransportError.NoError
        End Function

        Public Function maxTarifZone() As Integer
            Return _zones.Max(Function(z) z.id)
        End Function

        ''' <summary>
        ''' An unknown id gives FindIndex -1, which the list indexer rejects with an exception.
        ''' </summary>
        Public Function GetPrices(idZ As Integer) As List(Of Decimal)
            Dim idx As Integer = _zones.FindIndex(Function(z) z.id = idZ)
            Return _prix(idx)
        End Function

        Public ReadOnly Property Bornes As List(Of Decimal)
            Get
                Return _bornes
            End Get
        End Property

        ''' <summary>
        ''' The setter clears and refills the existing list, converting each ';'-separated piece to
        ''' Decimal implicitly.
        ''' </summary>
        Public Property BornesStr As String
            Get
                Using sep As New cStringSeparator(";")
                    For Each v As Decimal In _bornes
                        sep.AddElement(v)
                    Next
                    Return sep.Build
                End Using
            End Get
            Set(value As String)
                Dim lstBornes As String() = value.Split(";"c)
                _bornes.Clear()
                For Each v As String In lstBornes
                    _bornes.Add(v)
                Next
            End Set
        End Property

        ' Return : index of bornes inserted, -1 otherwise.
        Public Function AddBorne(value As Decimal) As Integer
            ' Keeps thresholds ascending and adds a 0 price at the same position in every row.
            ' Appending returns -1, and so does a value equal to the last threshold, which adds
            ' nothing. With thresholds 100, 500 and row a, b, c, adding 250 gives 100, 250, 500
            ' and a, 0, b, c, so weights from 100 to under 250 now cost 0.
            If _bornes.Count = 0 OrElse _bornes(_bornes.Count - 1) < value Then
                _bornes.Add(value)
                For Each l As List(Of Decimal) In _prix
                    l.Add(0)
                Next
                Return -1
            End If
            For c As Integer = 0 To _bornes.Count - 1
                If _bornes(c) > value Then
                    _bornes.Insert(c, value)
                    For Each l As List(Of Decimal) In _prix
                        l.Insert(c, 0)
                    Next
                    Return c
                End If
            Next
            Return -1
        End Function


        ''' <summary>
        ''' indexPrix addresses a price column, 0 to Bornes.Count. With thresholds 100, 500 and row
        ''' a, b, c, index 2 leaves 100 with a, b. Index 0 leaves 500 with b, c, so weights under
        ''' 500 then cost b.
        ''' </summary>
        Public Sub DeleteBorne(indexPrix As Integer)
            For Each l As List(Of Decimal) In _prix
                l.RemoveAt(indexPrix)
            Next
            If indexPrix = Bornes.Count Then
                Bornes.RemoveAt(indexPrix - 1)
            Else
                Bornes.RemoveAt(indexPrix)
            End If

        End Sub

        ''' <summary>
        ''' Replaces the first match in place without re-sorting, so GetPrice stays correct only if
        ''' the order still holds. An absent oldValue gives index -1 and the indexer throws.
        ''' </summary>
        Public Sub RenameBorne(oldValue As Decimal, newValue As Decimal)
            Dim idx As Integer = Bornes.IndexOf(oldValue)
            Bornes(idx) = newValue
        End Sub

        Public ReadOnly Property Prix As List(Of List(Of Decimal))
            Get
                Return _prix
            End Get
        End Property

        ''' <summary>
        ''' Prices round-trip as XML of nested decimal lists; the setter replaces the list object.
        ''' </summary>
        Public Property PrixStr As String
            Get
                Dim xml As New Xml.Serialization.XmlSerializer(GetType(List(Of List(Of Decimal))))
                Using output As New IO.StringWriter()
                    xml.Serialize(output, _prix)
                    Return output.ToString()
                End Using
            End Get
            Set(value As String)
                Dim xml As New Xml.Serialization.XmlSerializer(GetType(List(Of List(Of Decimal))))
                Using input As New IO.StringReader(value)
                    _prix = DirectCast(xml.Deserialize(input), List(Of List(Of Decimal)))
                End Using
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The public read/write properties and implicit parameterless constructor let XmlSerializer
    ''' rebuild zones from ZonesStr.
    ''' </summary>
    Public Class Zone

        Private _id As Integer
        Public Property id As Integer
            Get
                Return _id
            End Get
            Set(value As Integer)
                _id = value
            End Set
        End Property

        Private _Nom As String
        Public Property Nom As String
            Get
                Return _Nom
            End Get
            Set(value As String)
                _Nom = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Codes come in groups of ten: -10s for carriers, -20s for grids, -30s for zones, with 0 for
    ''' success.
    ''' </summary>
    Public Enum TransportError
        NoError = 0
        DuplicateTransporteur = -10
        CannotDeleteTransporteur = -11
        DuplicateGrilleTarif = -20
        LastGrilleTransporteur = -21
        CannotDeleteGrille = -22
        DuplicateZone = -30
        CannotDeleteZone = -31
    End Enum

End Module
