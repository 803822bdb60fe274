' Keeps an offline copy of the till's article catalogue and stock figures so that lookups still
' work without a database connection. When connected, SaveDBData rebuilds three Hashtables from a
' dataset: articles by id, articles by EAN code, and stock by id. It serialises them with
' BinaryFormatter into files under Data, then asks the other managers to save their data and the
' options. The IdArt indexer reads those files back lazily through LoadStocks on the first lookup
' and sets the inherited current article and stock. The highest article id reached is kept in the
' options between runs, so a later save can fetch only newer articles.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports Syvoza.slCaisse
Imports Syvoza.slTools
Imports Syvoza.slConfigMgr
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slBase
Imports Syvoza.slEtiq
Imports Syvoza.slStock
Imports Syvoza.slStVt

Public Class cCaisseBackup
    Inherits cBaseCaisseBackup
    Implements IDisposable


    ''' <summary>
    ''' Set once cleanup has run, so a second Dispose call does nothing.
    ''' </summary>
    Private disposed As Boolean = False

    Private tr As CBaseTrace = CBaseTrace.GetTracePtr

    ''' <summary>
    ''' SaveStocks writes these files and LoadStocks reads them; the paths are fixed relative to the
    ''' executable folder, so the Data folder must exist for the write streams to open.
    ''' </summary>
    Dim artSaveFile As String = Application.StartupPath + "\Data\DBArt.dat"
    Dim artEANSaveFile As String = Application.StartupPath + "\Data\DBArtEAN.dat"
    Dim stocksSaveFile As String = Application.StartupPath + "\Data\DBStocks.dat"
    ''' <summary>
    ''' Highest article id already written to the article files; it is copied from caisseOptMgr and
    ''' back around SaveStocks, and is the lower bound of an incremental fetch.
    ''' </summary>
    Dim lastIdArt As Long

    ''' <summary>
    ''' artListArray maps idArt to artInfo, artEANListArray maps codeEAN to artInfo, and
    ''' stocksListArray maps idArt to stockInfo; each stays Nothing until a save or a lookup fills
    ''' it.
    ''' </summary>
    Dim artListArray As Hashtable
    Dim artEANListArray As Hashtable
    Dim stocksListArray As Hashtable

    Public Sub New()
        ' Turns on the tracer's timer so the TraceTime calls in the save path record elapsed
        ' times.
        tr.TraceTimer = True
    End Sub
    ''' <summary>
    ''' The three lookup tables are dropped only when called from Dispose(); the flag is set in both
    ''' cases.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposed Then
            If disposing Then
                If Not artListArray Is Nothing Then
                    artListArray.Clear()
                    artListArray = Nothing
                End If
                If Not artEANListArray Is Nothing Then
                    artEANListArray.Clear()
                    artEANListArray = Nothing
                End If
                If Not stocksListArray Is Nothing Then
                    stocksListArray.Clear()
                    stocksListArray = Nothing
                End If
            End If
        End If
        Me.disposed = True
    End Sub
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Public Sub SaveDBData(ByVal incremental As Boolean)
        tr.TraceFunctionEntry(False)
        ' Without a connection nothing is saved, and the files from the last connected run are
        ' left as they are.
        If gTxMgr.isConnected Then

            ' articles et stocks
            ' "articles" contient toutes les colonnes de la table Article plus les noms de fournisseur, modele et categorie associes a chaque article
            ' ainsi alors obtenu a partir d'une vue de slBase
            lastIdArt = caisseOptMgr.LastIdArt
            ' The stored id is loaded into the field first because SaveStocks reads it to choose
            ' an incremental fetch and advances it; writing it back before SaveOptions is what
            ' makes the new value persist.
            SaveStocks(incremental)
            caisseOptMgr.LastIdArt = lastIdArt

            tr.TraceTime("Debut sauvegarde vendeurs")
            gVendeurMgr.SaveDataLocally()
            tr.TraceTime("Fin sauvegarde vendeurs")

            tr.TraceTime("Debut sauvegardes diverses ")
            caisseDataMgr.SaveDBData()
            tr.TraceTime("Fin sauvegardes diverses ")

            ' The Options part
            Using dcC As New dcCommunDataContext(gDBConfigMgr.cxString)
                ' Refreshes the global option string from the Options row with id 1;
                ' FirstOrDefault yields Nothing when that row is missing.
                caisseOptMgr.GlobalOpt = (From o In dcC.Options _
                    Where o.id = 1 _
                    Select o.optionStr).FirstOrDefault()
            End Using
            ' Persists all till options, including the LastIdArt written above, so it must come
            ' after both assignments.
            caisseOptMgr.SaveOptions()
            If Not gVenteAssistDataMgr Is Nothing Then
                gVenteAssistDataMgr.SaveDBData()
            End If
        End If

        tr.TraceFunctionExit()
    End Sub

    ''' <summary>
    ''' Builds the three lookup tables and writes them to disk. In incremental mode only articles
    ''' with idArt above lastIdArt are fetched and merged into the tables read back from the
    ''' previous files; otherwise everything is fetched into empty tables. The stock table is
    ''' rebuilt from the fetched stock rows in both modes.
    ''' </summary>
    Private Sub SaveStocks(ByVal incremental As Boolean)
        ' Recupere d'abord la table articles, a laquelle on concatene
        ' les donnees de la table stocks correspondant au meme idArt
        tr.TraceFunctionEntry(False)
        Dim i As Integer
        Dim ok As Boolean = True
        Dim articlesDs As C1.Data.C1DataSet
        Dim articlesCDV, stocksCDV As C1.Data.C1DataView
        Dim stock As stockInfo
        Dim artWanted As artInfo

        If gTxMgr.isConnected Then

            ' Restricts the store selector to this poste's store before any fill.
            gMagSelector.MonoSelection = MyPoste.IdMag
            ' On ajoute les prix correspondant au magasin
            ' pour ne pas avoir besoin de filtrer ensuite grace au magasin

            articlesDs = New C1.Data.C1DataSet
            articlesCDV = New C1.Data.C1DataView
            stocksCDV = New C1.Data.C1DataView

            ' The dataset definition is looked up by name in slDataLibrary; both views share this
            ' dataset, one over the articles view and one over the stocks view, each sorted by
            ' idArt.
            articlesDs.DataLibrary = "slDataLibrary"
            articlesDs.DataSetDef = "DSCaisseBackup"
            articlesDs.FillOnRequest = False
            articlesDs.SchemaClassName = "Syvoza.slDataLibrary.DataClass"

            articlesCDV.DataSet = articlesDs
            articlesCDV.Sort = "idArt"
            articlesCDV.TableViewName = "CaisseBackup"

            stocksCDV.DataSet = articlesDs
            stocksCDV.Sort = "idArt"
            stocksCDV.TableViewName = "CaisseBackupStocks"

            ' Incremental only when a previous id exists and both article files are present; e.g.
            ' lastIdArt = 500 fetches only rows with idArt > 500.
            If incremental AndAlso lastIdArt <> 0 AndAlso File.Exists(artSaveFile) AndAlso File.Exists(artEANSaveFile) Then
                tr.TraceTime("Recherche stocks idArt > " & lastIdArt & " en base")
                articlesDs.Fill(New C1.Data.FilterCondition(articlesDs, articlesCDV.TableViewName, "idArt > " & lastIdArt), False)
                ' With no new article there is nothing to merge, so ok = False skips rebuilding
                ' and rewriting the article files, which keep their content.
                If articlesCDV.Count = 0 Then
                    ok = False
                Else
                    ' Reads the previous article tables from disk so new rows are added to them
                    ' rather than replacing them; the stock table that LoadStocks also reloads is
                    ' replaced below.
                    LoadStocks(False)
                    LoadStocks(True)
                End If
            Else
                tr.TraceTime("Recherche stocks complets base")
                articlesDs.Fill()
                artListArray = New Hashtable
                artEANListArray = New Hashtable
            End If

            tr.TraceTime("Fin recherche base, préparation des tables articles et stocks")

            If ok Then
                ' When a key is already present the existing entry wins, so an EAN shared by two
                ' articles stays mapped to the one stored first.
                For i = 0 To articlesCDV.Count - 1
                    artWanted.idArt = CLng(articlesCDV.Item(i)("idArt"))
                    artWanted.EAN = CType(articlesCDV.Item(i)("codeEAN"), String)
                    artWanted.fourn = CType(articlesCDV.Item(i)("nomFourn"), String)
                    artWanted.model = CType(articlesCDV.Item(i)("nomMod"), String)
                    artWanted.categ = CType(articlesCDV.Item(i)("nomCat"), String)
                    artWanted.designation = CType(articlesCDV.Item(i)("designation"), String)
                    artWanted.tva = slCaisse.Utils.GetTVALocale(CDbl(articlesCDV.Item(i)("tva")))
                    If Not artListArray.Contains(artWanted.idArt) Then
                        artListArray.Add(artWanted.idArt, artWanted)
                    End If
                    If Not artEANListArray.Contains(artWanted.EAN) Then
                        artEANListArray.Add(artWanted.EAN, artWanted)
                    End If
                Next i
                ' The view is sorted by idArt, so the last row holds the highest id; e.g. new rows
                ' 501, 502 and 503 leave lastIdArt at 503 for the next incremental save.
                lastIdArt = artWanted.idArt
            End If

            ' Hashtable.Add raises an exception if two stock rows share an idArt.
            stocksListArray = New Hashtable

            For i = 0 To stocksCDV.Count - 1
                stock.qte = CInt(stocksCDV.Item(i)("qteStock"))
                stock.pv = CDbl(stocksCDV.Item(i)("pv"))
                stock.pvs = CDbl(stocksCDV.Item(i)("pvs"))
                stock.pa = CDbl(stocksCDV.Item(i)("pa"))
                stocksListArray.Add(CLng(stocksCDV.Item(i)("idArt")), stock)
            Next i
            tr.TraceTime("Fin préparation tables")

            ' Serialise les stocks avec un formatter binaire
            ' Puis stocke les streams dans des fichiers
            Dim formatter As New BinaryFormatter
            tr.TraceTime("Debut sauvegarde sur stream ")
            ' Article files are rewritten only when the tables were rebuilt; the stock file is
            ' written on every connected call.
            If ok Then
                Dim artStream As FileStream = New FileStream(artSaveFile, FileMode.OpenOrCreate, FileAccess.Write)
                Dim artEANStream As FileStream = New FileStream(artEANSaveFile, FileMode.OpenOrCreate, FileAccess.Write)
                Try
                    formatter.Serialize(artStream, artListArray)
                    formatter.Serialize(artEANStream, artEANListArray)
                Finally
                    artStream.Close()
                    artEANStream.Close()
                End Try
            End If
            Dim stocksStream As FileStream = New FileStream(stocksSaveFile, FileMode.OpenOrCreate, FileAccess.Write)
            Try
                formatter.Serialize(stocksStream, stocksListArray)
            Finally
                stocksStream.Close()
            End Try

            tr.TraceTime("Fin sauvegarde stocks sur stream ")

            ' The tables are released after writing; later IdArt lookups reload them from the
            ' files.
            If ok Then
                artListArray.Clear()
                artEANListArray.Clear()
            End If
            artListArray = Nothing
            artEANListArray = Nothing
            stocksListArray.Clear()
            stocksListArray = Nothing
            articlesDs.Clear()
            articlesCDV.Dispose()
            stocksCDV.Dispose()
            articlesDs.Dispose()
        End If
        tr.TraceFunctionExit()
    End Sub
    ''' <summary>
    ''' Lets the data managers reload their own local copies; the article and stock tables are not
    ''' loaded here but on the first IdArt lookup.
    ''' </summary>
    Public Sub LoadLocalData()
        caisseDataMgr.LoadDBData()
        If Not gVenteAssistDataMgr Is Nothing Then
            gVenteAssistDataMgr.LoadDBData()
        End If
    End Sub
    ''' <summary>
    ''' Reads one article table (by EAN when useEan is True, otherwise by id) and then the stock
    ''' table from the serialised files. When a file is missing, it shows a message saying the
    ''' application must run connected at least once, requests Application.Exit and leaves empty
    ''' tables so lookups find nothing.
    ''' </summary>
    Private Sub LoadStocks(ByVal useEan As Boolean)
        ' Charge les stocks serialises dans leur structure de
        ' Deserialisation
        tr.TraceFunctionEntry(True)
        Dim formatter As New BinaryFormatter
        If useEan Then
            If Not My.Computer.FileSystem.FileExists(artEANSaveFile) Then
                SyvozaMessage.Show(My.Resources.ErrorFichierDeSynchronisationIntrouvable & artEANSaveFile, My.Resources.ErrorLApplicationDoitEtreLanceeEnModeConnecteAuMoinsUneFois, My.Resources.TitleErreurDeLancement, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Exit()
                artEANListArray = New Hashtable
                stocksListArray = New Hashtable
                tr.TraceFunctionExit()
                Exit Sub
            End If
            artEANListArray = New Hashtable
            Dim artEANStream As FileStream = New FileStream(artEANSaveFile, FileMode.Open, FileAccess.Read)
            Try
                artEANListArray = DirectCast(formatter.Deserialize(artEANStream), Hashtable)
            Finally
                artEANStream.Close()
            End Try
        Else
            If Not My.Computer.FileSystem.FileExists(artSaveFile) Then
                SyvozaMessage.Show(My.Resources.ErrorFichierDeSynchronisationIntrouvable & artSaveFile, My.Resources.ErrorLApplicationDoitEtreLanceeEnModeConnecteAuMoinsUneFois, My.Resources.TitleErreurDeLancement, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Application.Exit()
                artListArray = New Hashtable
                stocksListArray = New Hashtable
                tr.TraceFunctionExit()
                Exit Sub
            End If
            artListArray = New Hashtable
            Dim artStream As FileStream = New FileStream(artSaveFile, FileMode.Open, FileAccess.Read)
            Try
                artListArray = DirectCast(formatter.Deserialize(artStream), Hashtable)
            Finally
                artStream.Close()
            End Try
        End If
        ' The stock table is reloaded on every call, whichever article table was read.
        If Not My.Computer.FileSystem.FileExists(stocksSaveFile) Then
            SyvozaMessage.Show(My.Resources.ErrorFichierDeSynchronisationIntrouvable & stocksSaveFile, My.Resources.ErrorLApplicationDoitEtreLanceeEnModeConnecteAuMoinsUneFois, My.Resources.TitleErreurDeLancement, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            stocksListArray = New Hashtable
            tr.TraceFunctionExit()
            Exit Sub
        End If
        stocksListArray = New Hashtable
        Dim stocksStream As FileStream = New FileStream(stocksSaveFile, FileMode.Open, FileAccess.Read)
        Try
            stocksListArray = DirectCast(formatter.Deserialize(stocksStream), Hashtable)
        Finally
            stocksStream.Close()
        End Try
        tr.TraceFunctionExit()
    End Sub
    ''' <summary>
    ''' Looks up an article by EAN when artId is -1, otherwise by id, loading the matching table
    ''' from disk on first use, and sets the inherited currentArt and currentStock. Returns the
    ''' idArt found, or -1 with both current values cleared.
    ''' </summary>
    Default Public Overloads Overrides ReadOnly Property IdArt(ByVal artId As Long, ByVal CodeEAN As String) As Long
        Get
            ' Le mode recherche veut quiconque cherche l'idArt correspondant 
            ' a l'artId fourni (-1) ou au CodeEAN fourni ("")
            ' doit avoir le temps de constituer complétement le tableau
            ' si necessaire.
            If artId = -1 Then
                ' Only the EAN table is loaded on this path; the id table stays as it was.
                If artEANListArray Is Nothing Then LoadStocks(True)
                If artEANListArray.ContainsKey(CodeEAN) Then
                    currentArt = CType(artEANListArray.Item(CodeEAN), artInfo)
                    currentStock = CType(stocksListArray.Item(currentArt.idArt), stockInfo)
                    Return currentArt.idArt
                Else
                    currentArt = Nothing
                    currentStock = Nothing
                    Return -1
                End If
            Else
                If artListArray Is Nothing Then LoadStocks(False)
                If artListArray.ContainsKey(artId) Then
                    currentArt = CType(artListArray.Item(artId), artInfo)
                    currentStock = CType(stocksListArray.Item(artId), stockInfo)
                    Return artId
                Else
                    currentArt = Nothing
                    currentStock = Nothing
                    Return -1
                End If
            End If
        End Get
    End Property

End Class
