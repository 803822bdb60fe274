' Prints address cards and grouped detail lists through CGridPrinter, and finds or creates the
' default client payment mode. Both print routines follow the same order. They add a title, set
' the shared default font and the line spacing, and build one RenderTable per row of the view.
' They then launch the document with preview either forced or taken from
' slBase.defs.MyPoste.DispPrintPrev.
Imports Syvoza.Detail.dtCateg.ECateg
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slTools
Imports C1.C1Preview
Imports C1.Data

Module Utils

  ''' <summary>
  ''' Each row becomes a two-column table headed "id - raison_sociale". The left column holds the
  ''' address lines and the postal line, and the right column holds responsable and the phones, with
  ''' at most three lines per side.
  ''' </summary>
  Friend Sub PrintFournClient(ByVal dv As C1DataView, ByVal titre As String, ByVal forcePreview As Boolean)
    Dim lineTextLeft As New List(Of String)
    Dim lineTextRight As New List(Of String)
    Using pr As New CGridPrinter
      pr.AddTitle(titre)
      ' These defaults are set on the class rather than on pr, so they also apply to any later
      ' CGridPrinter.
      CGridPrinter.DefaultFontName = "Courier New"
      CGridPrinter.DefaultFontSize = 8

      pr.DefaultLineSpacing = "1mm"
      Dim rdLeft As C1.Data.C1DataRow
      For i As Integer = 0 To dv.Count - 1
        rdLeft = dv.Item(i)
        lineTextLeft.Clear()
        lineTextRight.Clear()
        If rdLeft.Item("adresse") IsNot DBNull.Value AndAlso CStr(rdLeft.Item("adresse")).Length <> 0 Then
          lineTextLeft.Add(CStr(rdLeft.Item("adresse")))
        End If
        If rdLeft.Item("adresse2") IsNot DBNull.Value AndAlso CStr(rdLeft.Item("adresse2")).Length <> 0 Then
          lineTextLeft.Add(CStr(rdLeft.Item("adresse2")))
        End If
        Dim cpville As String
        Try
          ' String.Format renders DBNull as empty text, so missing code_postal and ville give two
          ' spaces. The Catch falls back to an empty string.
          cpville = String.Format("{0} {1} ", rdLeft.Item("code_postal"), rdLeft.Item("ville"))
        Catch ex As Exception
          cpville = ""
        End Try
        If rdLeft.Item("pays") IsNot DBNull.Value AndAlso CStr(rdLeft.Item("pays")).Length <> 0 Then
          cpville &= String.Format("({0})", rdLeft.Item("pays"))
        End If
        ' A length over 2 drops that two-space result. For example, "  " is skipped, while "75001
        ' Paris (France)" or "  (France)" is kept.
        If cpville.Length > 2 Then lineTextLeft.Add(cpville)
        If rdLeft.Item("responsable") IsNot DBNull.Value AndAlso CStr(rdLeft.Item("responsable")).Length <> 0 Then
          lineTextRight.Add("Resp: " & CStr(rdLeft.Item("responsable")))
        End If
        If rdLeft.Item("telephone1") IsNot DBNull.Value AndAlso CStr(rdLeft.Item("telephone1")).Length <> 0 Then
          lineTextRight.Add("Tel1: " & CStr(rdLeft.Item("telephone1")))
        End If
        If rdLeft.Item("telephone2") IsNot DBNull.Value AndAlso CStr(rdLeft.Item("telephone2")).Length <> 0 Then
          lineTextRight.Add("Tel2: " & CStr(rdLeft.Item("telephone2")))
        End If
        ' nbline is taken before padding, so only the longer side's count of lines is printed. For
        ' example, 2 address lines and 3 contact lines print 3 lines, with an empty left cell in
        ' the last.
        Dim nbline As Integer = Math.Max(lineTextLeft.Count, lineTextRight.Count)
        ' Padding both lists to three entries lets index 2 be read below without a range error.
        For j As Integer = lineTextLeft.Count To 2
          lineTextLeft.Add("")
        Next
        For j As Integer = lineTextRight.Count To 2
          lineTextRight.Add("")
        Next
        Dim ts As RenderTable = pr.PrepareTableCols(String.Format("{0} - {1}", rdLeft.Item("id"), rdLeft.Item("raison_sociale")), 2)
        If nbline >= 1 Then pr.AddTableColText(ts, New String() {lineTextLeft(0), lineTextRight(0)})
        If nbline >= 2 Then pr.AddTableColText(ts, New String() {lineTextLeft(1), lineTextRight(1)})
        If nbline >= 3 Then pr.AddTableColText(ts, New String() {lineTextLeft(2), lineTextRight(2)})
        pr.AddElement(ts)
      Next
      If forcePreview Then
        pr.LaunchPrintDoc("Syvoza Détail", True, 1)
      Else
        pr.LaunchPrintDoc("Syvoza Détail", slBase.defs.MyPoste.DispPrintPrev, 1)
      End If
    End Using
  End Sub


  ''' <summary>
  ''' For each dv row, the dvDetail rows with the same id are joined on detColName with ", " into a
  ''' one-column table titled by nom.
  ''' </summary>
  Friend Sub PrintGamGri(ByVal dv As C1.Data.C1DataView, ByVal dvDetail As C1.Data.C1DataView, ByVal detColName As String, ByVal title As String, ByVal forcePreview As Boolean)
    Dim sep As New cStringSeparator(", ")

    Using pr As New CGridPrinter
      pr.AddTitle(title)
      CGridPrinter.DefaultFontName = "Courier New"
      CGridPrinter.DefaultFontSize = 8
      pr.DefaultLineSpacing = "1mm"
      For i As Integer = 0 To dv.Count - 1
        Dim id As Integer = CType(dv(i)("id"), Integer)
        ' sep is reused, so it is cleared for every row to keep earlier values out.
        sep.Clean()
        ' The filter stays on the last id after the loop, so the caller's dvDetail remains
        ' filtered.
        dvDetail.RowFilter = "id=" & id
        For j As Integer = 0 To dvDetail.Count - 1
          sep.AddElement(CStr(dvDetail(j)(detColName)))
        Next
        Dim ts As RenderTable = pr.PrepareTableCols(dv(i)("nom").ToString(), 1)
        pr.AddTableColText(ts, New String() {sep.Build()})
        pr.AddElement(ts)
      Next
      If forcePreview Then
        pr.LaunchPrintDoc("Syvoza Détail", True, 1)
      Else
        pr.LaunchPrintDoc("Syvoza Détail", slBase.defs.MyPoste.DispPrintPrev, 1)
      End If
    End Using
  End Sub

  ''' <summary>
  ''' Returns the id of the row named "Aucun" or with shortcut 'S'. When neither exists, it inserts
  ''' seven payment modes plus that row in one SubmitChanges.
  ''' </summary>
  Function GetDefaultModeReglClient() As Integer

    Using dcDT As New dcCategDataContext(slConnect.defs.gDBConfigMgr.cxString)
      'Chercher s'il y a du type par défaut
      Dim mr As ModeReglClient = (From m As ModeReglClient In dcDT.ModeReglClients Where m.nom = "Aucun" Or m.shortcut = "S"c).FirstOrDefault
      If mr Is Nothing Then
        dcDT.ModeReglClients.InsertOnSubmit(New ModeReglClient With {.nom = "Espèce", .shortcut = "E"c})
        dcDT.ModeReglClients.InsertOnSubmit(New ModeReglClient With {.nom = "Chèque", .shortcut = "C"c})
        dcDT.ModeReglClients.InsertOnSubmit(New ModeReglClient With {.nom = "Traite", .shortcut = "T"c})
        dcDT.ModeReglClients.InsertOnSubmit(New ModeReglClient With {.nom = "Carte bleue", .shortcut = "U"c})
        dcDT.ModeReglClients.InsertOnSubmit(New ModeReglClient With {.nom = "LCR", .shortcut = "L"c})
        dcDT.ModeReglClients.InsertOnSubmit(New ModeReglClient With {.nom = "Virement", .shortcut = "V"c})
        dcDT.ModeReglClients.InsertOnSubmit(New ModeReglClient With {.nom = "Prélèvement", .shortcut = "P"c})
        Dim mrReturn As New ModeReglClient With {.nom = "Aucun", .shortcut = "S"c}
        dcDT.ModeReglClients.InsertOnSubmit(mrReturn)
        dcDT.SubmitChanges()
        ' The id is read only after SubmitChanges has written the row.
        Return mrReturn.id
      Else
        Return mr.id
      End If
    End Using
  End Function

End Module
