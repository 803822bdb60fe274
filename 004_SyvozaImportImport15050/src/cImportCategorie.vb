' Reads category records one by one from a random-access file into a CCat structure. Display lists
' them in a ListView. Import matches each record by its position against dvImportCat and passes it
' to FillCatRow. FillCatRow writes the category, sub-category, colour and size rows and the linked
' "ga_"/"gr_" rows. CategOpenSingleFile must succeed before any FileGet, and
' CategTerminateSingleFile closes the file and reports the counters updated along the way. Both
' read loops run until FileGet raises an IOException or stopNow is set.
#Region "Compiler options"
Option Explicit On
Option Strict On
#End Region

Imports System.IO
Imports Syvoza.slTools
Imports Syvoza.Import.ImpObj
Imports Syvoza.slConnect

Public Class cImportCategorie

#Region "General Declarations"
  ''' <summary>
  ''' categ holds the record just read. value is the boxed copy that FileGet fills, and it is
  ''' unboxed back into categ after each read.
  ''' </summary>
  Private categ As Import.CCat
  Private value As ValueType = categ
  Private tr As CBaseTrace = CBaseTrace.GetTracePtr()
#End Region


  ''' <summary>
  ''' recordLength comes from Len(categ), so the random-file record size follows the field order and
  ''' fixed widths of CCat.
  ''' </summary>
  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call.
    recordLength = Len(categ)
  End Sub

  ' Redéclarée pour modifier le comportement
  Public Overrides Sub Display(ByVal lsvResult As System.Windows.Forms.ListView, ByVal fgResult As C1.Win.C1FlexGrid.C1FlexGrid)
    ' Shows each record as one row: the code, the name cut to snom characters, then the
    ' sub-category, colour and size lists, each followed by its count. Each list joins its entries
    ' with a trailing ";". If rmaxcoul converts to 3, the colour column reads like "A;B;C;" and
    ' the next column shows 3.
    Dim i, lnbsc, lnbcoul, lnbtail As Integer
    Dim emeSousCat, st, stnorm, cc, st1, csc As String

    fgResult.Visible = False
    MyBase.Display(lsvResult)

    lsvResult.Columns.Add("code", 60, HorizontalAlignment.Left)
    lsvResult.Columns.Add("nom", 60, HorizontalAlignment.Left)
    lsvResult.Columns.Add("scat", 60, HorizontalAlignment.Left)
    lsvResult.Columns.Add("maxscat", 60, HorizontalAlignment.Left)
    lsvResult.Columns.Add("coul", 60, HorizontalAlignment.Left)
    lsvResult.Columns.Add("maxcoul", 60, HorizontalAlignment.Left)
    lsvResult.Columns.Add("tail", 60, HorizontalAlignment.Left)
    lsvResult.Columns.Add("maxtail", 60, HorizontalAlignment.Left)

    ' When the file cannot be opened, the columns stay but no rows are added and the file is not
    ' closed.
    If Not CategOpenSingleFile() Then
      Exit Sub
    End If

    lsvResult.BeginUpdate()
    Try
      Do
        ' With no record number, FileGet reads the next record in sequence.
        FileGet(currentFileNum, value)

        categ = CType(value, Import.CCat)

        ' Compte rendu de progression
        DoStepProgress(-1)

        Dim lvi As New ListViewItem(categ.code.ToString())

        ' snom gives the used length of the 17-character nom; a value above 17 makes Substring
        ' throw, and the general handler reports it.
        st = categ.nom.Substring(0, categ.snom)
        If ImpObj.defs.importMgr.checkDataOnDisplay Then
          NormalizeString(st)
        End If
        lvi.SubItems.Add(st)

        lnbsc = CType(RealToDouble(categ.rmaxsous), Integer)

        emeSousCat = ""
        stnorm = ConvertString(categ.scat)
        ' A count of zero skips the loop and leaves the column empty.
        For i = 1 To lnbsc
          st = GetRecord(stnorm, i, 21, False)
          If ImpObj.defs.importMgr.checkDataOnDisplay Then
            NormalizeString(st)
          End If
          emeSousCat = emeSousCat & st & ";"
        Next

        lvi.SubItems.Add(emeSousCat)
        lvi.SubItems.Add(lnbsc.ToString())

        lnbcoul = CType(RealToDouble(categ.rmaxcoul), Integer)

        cc = ""
        st1 = ConvertString(categ.coul)
        For i = 1 To lnbcoul
          st = GetRecord(st1, i, 11, False)

          If ImpObj.defs.importMgr.checkDataOnDisplay Then
            NormalizeString(st)
          End If

          cc = cc & st & ";"
        Next

        lvi.SubItems.Add(cc)
        lvi.SubItems.Add(lnbcoul.ToString())

        lnbtail = CType(RealToDouble(categ.rmaxtaille), Integer)
        csc = ""
        st1 = ConvertString(categ.taille)
        For i = 1 To lnbtail
          st = GetRecord(st1, i, 6, False)

          If ImpObj.defs.importMgr.checkDataOnDisplay Then
            NormalizeString(st)
          End If

          csc = csc & st & ";"
        Next

        lvi.SubItems.Add(csc)
        lvi.SubItems.Add(lnbtail.ToString())

        lsvResult.Items.Add(lvi)

        ' currentRecordNumber counts the records read; Import uses it as the row position key.
        currentRecordNumber += 1

        ' stopNow is checked after each record, and Sleep(0) yields the thread between reads.
        If ImpObj.defs.importMgr.stopNow Then Exit Do

        System.Threading.Thread.Sleep(0)
      Loop
    Catch Exp As IOException
    Catch Exp As Exception
      DoRaiseException(Exp)
    End Try
    ' EndUpdate sits after the Try, so the list redraws however the loop ended.
    lsvResult.EndUpdate()
    CategTerminateSingleFile()
  End Sub

  Public Overrides Sub Import()
    ' Runs two preparation procedures, fills DSImportCat2, then stores every record through
    ' FillCatRow. The dataset is written back by Update, which runs inside the IOException handler
    ' that ends reading. A loop left through Exit Do therefore reaches CategTerminateSingleFile
    ' without calling Update.
    Dim pos As Integer
    Dim row As C1.Data.C1DataRow

    tr.TraceFunctionEntry(False)

    MyBase.Import()

    ' No file was opened, so the method exits without calling CategTerminateSingleFile.
    If Not CategOpenSingleFile() Then
      SyvozaMessage.Show("Impossible de trouver le fichier des catégories", "Import")
      Exit Sub
    End If

    Try
      Dim pe As New cProcExec("Import_InitializeMiscTables")
      pe.Exec()
      pe.Dispose()

      pe = New cProcExec("Import_InitCategTables")
      pe.Exec()
      pe.Dispose()

      ' Fill comes after both procedures, so the views see the tables as those procedures leave
      ' them.
      DSImportCat2.Fill()

      Do
        FileGet(currentFileNum, value)

        categ = CType(value, Import.CCat)

        ' Compte rendu de progression
        DoStepProgress(-1)

        ' In partial mode, a record whose position is already in dvImportCat reuses that row, so
        ' FillCatRow updates it; an unknown position gets a new row.
        If ImpObj.defs.importMgr.isPartial Then
          pos = dvImportCat.Find(currentRecordNumber)
          If pos < 0 Then
            tr.TraceMsg("Import partiel: Nouvelle catégorie", TraceLevel.Verbose)
            row = dvImportCat.AddNew()
            row("pos") = currentRecordNumber
            addedRecords += 1
          Else
            row = dvImportCat.Item(pos)
          End If
        Else
          ' In full mode, a position that is already present means the data was imported before,
          ' so reading stops with a warning.
          pos = dvImportCat.Find(currentRecordNumber)
          If pos >= 0 Then
            DoAddWarning("Enregistrement en double dans les catégories! Vous ne pouvez pas lancer un import complet deux fois de suite!", warningLevelEnum.warnINFO)
            Exit Do
          Else
            row = dvImportCat.AddNew()
            row("pos") = currentRecordNumber
            addedRecords += 1
          End If
        End If

        FillCatRow(categ, row)

        currentRecordNumber += 1

        If ImpObj.defs.importMgr.stopNow Then Exit Do

        System.Threading.Thread.Sleep(0)
      Loop
    Catch exp As IOException
      Try
        tr.TraceMsg("Début de la sauvegarde sur disque", TraceLevel.Verbose)
        DSImportCat2.Update()
        tr.TraceMsg("Sauvegarde sur disque: ok", TraceLevel.Verbose)
      Catch exp1 As Exception
        ' An error whose message mentions IX_Categorie becomes a warning about two categories with
        ' the same name. Any other error is traced with the last SQL request and raised.
        If exp1.Message.IndexOf("IX_Categorie") <> -1 Then
          DoAddWarning("Vous avez deux catégories qui ont le même nom !" & vbCrLf & _
                       "Vérifiez la liste de vos catégories dans le programme Detail et relancez l'import.", _
                       warningLevelEnum.warnINFO)
        Else
          tr.TraceMsg("Derniere requette exécutée: " & slBase.defs.LastC1SQLRequest, TraceLevel.Verbose)
          DoRaiseException(exp1)
        End If
      End Try
    Catch exp As Exception
      tr.TraceMsg("Autre exception", TraceLevel.Verbose)
      DoRaiseException(exp)
    End Try

    tr.TraceMsg("Fermeture fichier", TraceLevel.Verbose)
    CategTerminateSingleFile()
    tr.TraceMsg("Fermeture fichier OK", TraceLevel.Verbose)

    tr.TraceFunctionExit()
  End Sub

  ''' <summary>
  ''' Writes one record into the views. The previous category name is captured before it is
  ''' overwritten, because the existing "ga_" and "gr_" rows are found under that old name. idcat is
  ''' read after EndEdit. A value of zero or more makes the child rows be looked up by position and
  ''' category, while a negative value makes every child row be added.
  ''' </summary>
  Private Sub FillCatRow(ByVal categ As Import.CCat, ByVal row As C1.Data.C1DataRow)
    Dim i, j, pos, lnbsc, lnbcoul, lnbtail As Integer
    Dim st1, emeSousCat, scat, ScatOld, st, cc, csc As String
    Dim lGamId, lGriId As Integer

    ' Catégorie
    Dim ICAT(1) As Object
    Dim idcat As Integer

    ' Sous categories
    Dim iscatid As Integer

    ' Couleurs
    Dim ICOUL(1) As Object
    Dim icoulid As Integer

    ' Tailles
    Dim ITAILIM(1) As Object
    Dim itailid As Integer

    ' Gammes
    Dim IGAMCOUL(1) As Object

    Dim coulIds As New ArrayList
    Dim tailIds As New ArrayList

    ScatOld = ""
    st = ConvertString(categ.nom.Substring(0, categ.snom))

    NormalizeString(st)

    ' A Detached row is one just created by AddNew and has no earlier name, so ScatOld stays
    ' empty.
    If row.RowState <> C1.Data.DataRowStateEnum.Detached Then
      ScatOld = CType(row("nom"), String)
    End If

    row("nom") = st
    row("idTVA") = 0
    row.EndEdit()

    idcat = CType(row("id"), Integer)

    ' Modified rows count as changed. Added rows get a warning in partial mode only, since Import
    ' has already counted them in addedRecords.
    If row.RowState = C1.Data.DataRowStateEnum.Modified Then
      DoAddWarning(st & " modifié", warningLevelEnum.warnCHANGE)
      changedRecords += 1
    End If

    If ImpObj.defs.importMgr.isPartial And row.RowState = C1.Data.DataRowStateEnum.Added Then
      DoAddWarning(st & " ajouté", warningLevelEnum.warnCHANGE)
    End If

    lnbsc = CType(RealToDouble(categ.rmaxsous), Integer)

    emeSousCat = ConvertString(categ.scat)

    ' Sub-category rows are keyed on the pair (position, idcat) passed to Find as a two-element
    ' array.
    For i = 1 To lnbsc
      scat = GetRecord(emeSousCat, i, 21, False)

      NormalizeString(scat)

      If idcat >= 0 Then
        ICAT(0) = i : ICAT(1) = idcat
        iscatid = dvImportSCat.Find(ICAT)
        If iscatid >= 0 Then
          row = dvImportSCat.Item(iscatid)
        Else
          row = dvImportSCat.AddNew()
        End If
      Else
        row = dvImportSCat.AddNew()
      End If

      row("nomSCat") = scat
      row("idCat") = idcat
      row("posSCat") = i
      row("idCat_Imp") = idcat
      row.EndEdit()

      If row.RowState = C1.Data.DataRowStateEnum.Modified Then
        DoAddWarning(st & ": sous categorie " & scat & " modifiée", warningLevelEnum.warnCHANGE)
      End If

      If ImpObj.defs.importMgr.isPartial And row.RowState = C1.Data.DataRowStateEnum.Added Then
        DoAddWarning(st & ": sous categorie " & scat & " ajoutée", warningLevelEnum.warnCHANGE)
      End If
    Next

    ' Mise à jour de la gamme

    ' Recherche de la gamme

    ' Mettre le prefix dans une moulinette globale
    If idcat >= 0 Then
      ' For an existing category the gamme is found under the old name and renamed. For example,
      ' renaming X to Y finds "ga_X" and sets "ga_Y"; if it is not found, the import stops with an
      ' exception.
      pos = dvImportGam.Find("ga_" & ScatOld)
      If pos < 0 Then
        Throw New cTools.SyvozaException("La gamme ga_" & ScatOld & " est introuvable!")
      End If
      row = dvImportGam.Item(pos)
      lGamId = CType(row("id"), Integer)
      row("nom") = "ga_" & st
      tr.TraceMsg("Gamme existante: ga_" & st, TraceLevel.Verbose)
    Else
      tr.TraceMsg("Nouvelle gamme: ga_" & st, TraceLevel.Verbose)
      row = dvImportGam.AddNew()
      row("idCat") = idcat
      row("nom") = "ga_" & st
      row.EndEdit()
      lGamId = CType(row("id"), Integer)
    End If

    ' ----------------------------------------------------------------------

    cc = ConvertString(categ.coul)

    lnbcoul = CType(RealToDouble(categ.rmaxcoul), Integer)

    ' Comme on a vidé la table avant, le seul cas ou PartialMode=True et
    ' rowkey > 0 est celui de la MAJ par copie de catal existant
    IGAMCOUL(0) = lGamId

    ' Each colour name is normalized, looked up in dvCoul and created there if missing. Its id is
    ' kept in coulIds, and the (gamme, colour) link is added to dvGamCoul if absent.
    For i = 1 To lnbcoul
      If idcat >= 0 Then ' partial ou mise à jour
        ICOUL(0) = i : ICOUL(1) = idcat
        icoulid = dvImportCoul.Find(ICOUL)
        If icoulid < 0 Then
          row = dvImportCoul.AddNew()
        Else
          row = dvImportCoul.Item(icoulid)
        End If
      Else
        row = dvImportCoul.AddNew()  ' On ajoute un item dans TCol
      End If

      st1 = GetRecord(cc, i, 11, False)
      NormalizeString(st1)

      pos = dvCoul.Find(st1)
      If pos < 0 Then
        Dim rdf As C1.Data.C1DataRow = dvCoul.AddNew()
        rdf("nom") = st1
        rdf.EndEdit()
        icoulid = CType(rdf("id"), Integer)
      Else
        icoulid = CType(dvCoul.Item(pos)("id"), Integer)
      End If
      coulIds.Add(icoulid)

      ' Dans TGamCoul
      IGAMCOUL(1) = icoulid

      pos = dvGamCoul.Find(IGAMCOUL)
      If pos < 0 Then
        Dim rdf As C1.Data.C1DataRow = dvGamCoul.AddNew()
        rdf("idGam") = lGamId
        rdf("idCoul") = icoulid
        rdf.EndEdit()
      End If

      row("pos") = i
      row("idCat") = idcat
      row("id") = icoulid
      row.EndEdit()
    Next

    ' Links are pruned only when the gamme has more links than the record has colours. For
    ' example, 5 links and 3 colours leaves the 2 unlisted links deleted. Walking backwards keeps
    ' indices valid while rows are removed, and the filter is cleared afterwards.
    dvGamCoul.RowFilter = "idGam=" & lGamId
    If dvGamCoul.Count > lnbcoul Then
      For j = dvGamCoul.Count - 1 To 0 Step -1
        If Not coulIds.Contains(dvGamCoul.Item(j)("idCoul")) Then
          dvGamCoul.Item(j).Delete()
        End If
      Next
    End If
    dvGamCoul.RowFilter = ""

    ' ---------------------------------------------------------------------------------
    ' mise à jour des grilles

    ' Recherche de la grille

    ' Mettre le prefix dans une moulinette globale

    If idcat >= 0 Then
      ' Same pattern as the gamme: an existing grille is found under "gr_" plus the old name and
      ' renamed; otherwise a new one is added.
      pos = dvImportGri.Find("gr_" & ScatOld)
      If pos < 0 Then
        Throw New cTools.SyvozaException("La grille gr_" & ScatOld & " est introuvable!")
      Else
        row = dvImportGri.Item(pos)
        lGriId = CType(row("id"), Integer)
        row("nom") = "gr_" & st
      End If
    Else
      row = dvImportGri.AddNew()
      row("idCat") = idcat
      row("nom") = "gr_" & st
      row.EndEdit()
      lGriId = CType(row("id"), Integer)
    End If

    lnbtail = CType(RealToDouble(categ.rmaxtaille), Integer)

    csc = ConvertString(categ.taille)

    ' Comme on a vidé la table avant, le seul cas ou PartialMode=True et
    ' rowkey > 0 est celui de la MAJ par copie de catal existant

    For i = 1 To lnbtail
      ' On regarde dans TGTail si la taille existe déjà
      If idcat >= 0 Then
        ITAILIM(0) = i : ITAILIM(1) = idcat
        itailid = dvImportTail.Find(ITAILIM)
        If itailid < 0 Then
          row = dvImportTail.AddNew()
        Else
          row = dvImportTail.Item(itailid)
        End If
      Else
        row = dvImportTail.AddNew()
      End If

      st1 = GetRecord(csc, i, 6, False)
      NormalizeString(st1)

      pos = dvTail.Find(st1)


      If pos < 0 Then
        Dim rdf As C1.Data.C1DataRow = dvTail.AddNew()
        rdf("nom") = st1
        rdf.EndEdit()
        itailid = CType(rdf("id"), Integer)
      Else
        itailid = CType(dvTail.Item(pos)("id"), Integer)
      End If
      tailIds.Add(itailid)


      ' Dans TGriTaille
      ' On cherche si la grille a déjà ce code taille
      IGAMCOUL(0) = lGriId : IGAMCOUL(1) = itailid
      ' IGAMCOUL is reused here as the key (grille, size). An existing link only has its rang
      ' updated to the size's position i.
      pos = dvGriTail.Find(IGAMCOUL)
      If pos >= 0 Then
        dvGriTail.Item(pos).Item("rang") = i
      Else
        Dim rdc As C1.Data.C1DataRow = dvGriTail.AddNew()
        rdc("idGri") = lGriId
        rdc("idTail") = itailid
        rdc("rang") = i
        rdc.EndEdit()
      End If

      row("pos") = i
      row("idCat") = idcat
      row("id") = itailid
      row.EndEdit()
    Next

    ' Unlike the colour links, which are pruned in both modes, size links are pruned only in
    ' partial mode.
    If ImpObj.defs.importMgr.isPartial Then
      dvGriTail.RowFilter = "idGri=" & lGriId
      If dvGriTail.Count > lnbtail Then
        For j = dvGriTail.Count - 1 To 0 Step -1
          If Not tailIds.Contains(dvGriTail.Item(j)("idTail")) Then
            dvGriTail.Item(j).Delete()
          End If
        Next
      End If
      dvGriTail.RowFilter = ""
    End If


  End Sub

  ' Redéclarées pour tracing
  Protected Overrides Function CategOpenSingleFile() As Boolean
    ' MyOpenFile returns -1 on failure, which becomes False. Otherwise length divided by
    ' recordLength sets both progress ranges, so a file ten records long gives ten steps.
    Dim lFileLen As Long

    lFileLen = MyOpenFile(currentFileName, recordLength, currentFileNum)
    If lFileLen < 0 Then
      Return False
    Else
      DoInitGeneralProgress(CInt(lFileLen / recordLength))
      DoInitFileProgress(CInt(lFileLen / recordLength))
      DoSelectFile(Nothing)
    End If

    Return True
  End Function

  ''' <summary>
  ''' Closes the file first. After a user stop, only the interruption warning is added. Otherwise
  ''' the report lists the record and creation counts, plus the modified and deleted counts in
  ''' partial mode. EndProcessing runs in both cases.
  ''' </summary>
  Protected Overrides Sub CategTerminateSingleFile()

    FileClose(currentFileNum)

    If ImpObj.defs.importMgr.stopNow = True Then
      DoAddWarning("Interruption de l'utilisateur !", warningLevelEnum.warnWARNING)
    Else
      DoAddWarning(vbCrLf & "Nombre d'enregistrements dans le fichier: " & (currentRecordNumber - 1), warningLevelEnum.warnREPORT)
      DoAddWarning("Nombre d'enregistrements créés: " & addedRecords, warningLevelEnum.warnREPORT)
      If ImpObj.defs.importMgr.isPartial Then
        DoAddWarning("Nombre d'enregistrements modifiés: " & changedRecords, warningLevelEnum.warnREPORT)
        DoAddWarning("Nombre d'enregistrements effacés: " & deletedRecords, warningLevelEnum.warnREPORT)
      End If
    End If

    EndProcessing()
  End Sub

End Class
