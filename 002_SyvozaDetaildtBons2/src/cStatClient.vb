' Keeps per-client, per-date totals in the StatClients table in step with invoices of type 5 and
' 6. AddStatFact and DeleteStatFact each find the stat row for an invoice's client and date
' (AddStatFact creates it if missing). Both then call UpdateLineStat, which adds or subtracts the
' invoice's amounts, delivery count, article count and purchase cost. InitStatClient seeds the
' table by replaying every such invoice once.
Imports System.Data.Linq
Imports Syvoza.Detail.dtBons2.EClient
Imports Syvoza.slConnect

Public Class cStatClient
    Public Shared Sub InitStatClient()
        Using db = New dcClientDataContext(defs.gDBConfigMgr.cxString)
            ' Seeding runs only on an empty table; replaying invoices into existing rows would
            ' double every total.
            If (db.StatClients.Count = 0) Then
                For Each fa In (From f In db.FactureAvoirs Where f.type = 5 OrElse f.type = 6)
                    AddStatFact(fa.id)
                Next
            End If
        End Using
    End Sub


    Public Shared Sub AddStatFact(ByVal idFact As Integer)
        Dim fa As FactureAvoir
        Dim lineStat As StatClient
        Dim db As dcClientDataContext
        ' With an ambient transaction, the context reuses its connection and transaction, so the
        ' stat change commits or rolls back with the caller's work.
        If defs.gTxMgr.CurrentTransaction IsNot Nothing Then
            db = New dcClientDataContext(defs.gTxMgr.cx)
            db.Transaction = defs.gTxMgr.CurrentTransaction
        Else
            db = New dcClientDataContext(defs.gDBConfigMgr.cxString)
        End If

        Try
            ' First throws when the id does not exist; the Finally block still disposes the
            ' context.
            fa = (From f In db.FactureAvoirs Where f.id = idFact).First()
            If (fa.LivraisonRetours.Count <> 0) Then

                ' The client comes from the first linked delivery's idFourn. Invoices with no
                ' deliveries leave the stats untouched.
                lineStat = (From s In db.StatClients Where s.idClient = CInt(fa.LivraisonRetours.First().idFourn) And s.date = fa.dateFact).FirstOrDefault

                If lineStat Is Nothing Then
                    lineStat = New StatClient With {.idClient = fa.LivraisonRetours.First().idFourn, .date = fa.dateFact}
                    db.StatClients.InsertOnSubmit(lineStat)
                End If
                UpdateLineStat(True, db, lineStat, fa)
                db.SubmitChanges()
            End If
        Finally
            db.Dispose()
        End Try
    End Sub

    Public Shared Sub DeleteStatFact(ByVal idFact As Integer)
        Dim fa As FactureAvoir
        Dim lineStat As StatClient
        Dim db As dcClientDataContext
        If defs.gTxMgr.CurrentTransaction IsNot Nothing Then
            db = New dcClientDataContext(defs.gTxMgr.cx)
            db.Transaction = defs.gTxMgr.CurrentTransaction
        Else
            db = New dcClientDataContext(defs.gDBConfigMgr.cxString)
        End If


        fa = (From f In db.FactureAvoirs Where f.id = idFact).First()
        If fa.LivraisonRetours.Count <> 0 Then
            ' No row is created here; if none matches, nothing is subtracted.
            lineStat = (From s In db.StatClients Where s.idClient = CInt(fa.LivraisonRetours.First().idFourn) And s.date = fa.dateFact).FirstOrDefault
        End If
        If lineStat IsNot Nothing Then
            UpdateLineStat(False, db, lineStat, fa)
            db.SubmitChanges()
        End If
        db.Dispose()
    End Sub

    Private Shared Sub UpdateLineStat(ByVal addStat As Boolean, db As dcClientDataContext, ByVal lineStat As StatClient, ByVal fact As FactureAvoir)
        ' Counts the deliveries linked to this invoice; this count goes into nbrVente.
        Dim nbr = db.LivraisonRetours.Count(Function(l) CInt(l.idFact) = fact.id)
        ' The filter keeps a single idFact, so the grouping yields at most one row. FirstOrDefault
        ' gives Nothing when the invoice has no lines of this kind.
        Dim la = (From li In db.LigneLivrs Join l In db.LivraisonRetours On li.idLivr Equals l.id
                  Where l.idFact = fact.id
                  Group By idf = l.idFact Into nbrArt = Sum(li.quantite), PAExp = Sum(li.quantite * li.prixAchatExpediteur)).FirstOrDefault
        Dim lb = (From li In db.LigneLivrLibres Join l In db.LivraisonRetours On li.idLivr Equals l.id
                  Where l.idFact = fact.id
                  Group By idf = l.idFact Into nbrArt = Sum(li.quantite), PA = Sum(li.quantite * li.pa)).FirstOrDefault


        Dim addition As Integer
        ' Removing an invoice flips the sign used when adding it. For example, adding a type 6
        ' invoice gives -1 and removing it gives +1, so a delete exactly reverses the matching
        ' add.
        If (fact.type = 5 AndAlso addStat) OrElse (fact.type = 6 AndAlso Not addStat) Then
            addition = 1
        Else
            addition = -1
        End If
        lineStat.totVente += fact.montant * addition
        lineStat.totVenteHT += fact.montantHT * addition

        lineStat.nbrVente += nbr * addition
        If la IsNot Nothing Then
            lineStat.nbrArticle += la.nbrArt * addition
            lineStat.totAchat += la.PAExp.Value * addition
        End If
        ' Free lines add to the same article count and purchase total as regular lines, but their
        ' cost uses pa.
        If lb IsNot Nothing Then
            lineStat.nbrArticle += lb.nbrArt * addition
            lineStat.totAchat += lb.PA * addition
        End If
    End Sub
End Class
