Imports Syvoza.slCommun
Imports Syvoza.slConnect.defs

Partial Public Class frmRechRegl

    ''' <summary>
    ''' The client payments of the period (entry date, or collection date with "Période règlement";
    ''' none with "Toutes périodes") of the selected clients, each with what is left of it after the
    ''' invoices it settles (solde); "non pointés" keeps those with something left.
    ''' </summary>
    Protected Overrides Function FillGrid() As Integer
        ' The options are copied on the UI thread, so the query below never touches the controls.
        Dim allPeriods, onCollection, onlyOpen As Boolean
        Dim startDate, endDate As Date
        Dim clients As List(Of Integer) = Nothing
        Me.Invoke(Sub()
                      allPeriods = chkAllPeriods.Checked
                      onCollection = chkRegl.Checked
                      onlyOpen = chkNonPointe.Checked
                      startDate = ucDateSel.StartDate.Date
                      ' One day is added so that the test d < endDate covers the whole last day:
                      ' an end of 31/03 keeps everything before 01/04 00:00.
                      endDate = ucDateSel.EndDate.Date.AddDays(1)
                      ' clients stays Nothing when every client is selected, which means no client
                      ' filter is applied.
                      If gClientSelector IsNot Nothing AndAlso Not gClientSelector.AllElemSelected Then clients = gClientSelector.SelectedElemListOfInt()
                  End Sub)
        Dim rows As New List(Of Object())
        Using dc As New dcReglementDataContext(gDBConfigMgr.cxString)
            ' Names and modes are loaded whole into dictionaries. An unknown client or mode shows
            ' as "".
            Dim noms = dc.FournMags.Where(Function(c) c.type = 3).ToDictionary(Function(c) c.id, Function(c) c.raison_sociale)
            Dim modes = dc.ModeReglClients.ToDictionary(Function(m) m.id, Function(m) m.nom)
            ' Settlements are loaded into memory and summed per payment. A payment with no
            ' settlement has no key and gets 0 below.
            Dim sums = dc.Regl_Facts.ToList().GroupBy(Function(rf) rf.idRegl).ToDictionary(Function(g) g.Key, Function(g) g.Sum(Function(rf) rf.montant))
            ' Every payment is loaded, and the period, client and open filters are applied in the
            ' loop.
            Dim q = From r In dc.Reglement.ToList()
                    Select r, nomClient = If(noms.ContainsKey(r.idClient), noms(r.idClient), ""),
                           modeRegl = If(modes.ContainsKey(r.idModeRegl), modes(r.idModeRegl), ""),
                           affecte = If(sums.ContainsKey(r.id), sums(r.id), 0D)
            For Each p In q.ToList()
                ' chkRegl decides whether the period applies to the collection date or the entry
                ' date.
                Dim d = If(onCollection, p.r.dateEncaissement, p.r.dateSaisie)
                If Not allPeriods AndAlso (d < startDate OrElse d >= endDate) Then Continue For
                If clients IsNot Nothing AndAlso Not clients.Contains(p.r.idClient) Then Continue For
                ' A payment of 500 with 300 allocated leaves 200. Only an exact 0 is dropped by
                ' "non pointés", so an over-allocated, negative remainder stays.
                Dim solde = p.r.montant - p.affecte
                If onlyOpen AndAlso solde = 0 Then Continue For
                ' Values are in grid column order, and a null numRemise shows as 0.
                rows.Add(New Object() {p.r.id, p.r.idClient, p.nomClient, p.r.dateSaisie, p.r.dateEncaissement, p.r.montant, solde, p.modeRegl, If(p.r.numRemise, 0)})
            Next
        End Using
        ' The grid is filled in a single call on the UI thread.
        Me.Invoke(Sub()
                      For Each v In rows
                          Dim gr = AddRow()
                          For i = 0 To v.Length - 1
                              gr(i) = v(i)
                          Next
                      Next
                  End Sub)
        Return rows.Count
    End Function
End Class
