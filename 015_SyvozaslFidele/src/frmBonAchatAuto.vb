' Imports a CSV of article codes and percentages and creates one automatic purchase voucher row
' per article and selected store, using the form's offer and validity date ranges. The import
' handler runs in a fixed order: it validates the store selection and dates, reads the file into a
' dictionary keyed by article id, rejects the whole import if any article already has an
' overlapping offer in a selected store, then inserts every row and saves them with a single
' SubmitChanges. Problems with individual lines are collected in an extended message window and
' shown at the end.
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports Syvoza.slTools

Public Class frmBonAchatAuto
    ''' <summary>
    ''' Becomes True only after SubmitChanges returns without throwing, and nothing here sets it
    ''' back to False.
    ''' </summary>
    Public hasChanges As Boolean = False

    ''' <summary>
    ''' Shadows, so this runs only through a reference typed as this form. It removes the existing
    ''' selector from Controls and adds a new ucMagSel built from it, which avoids two instances on
    ''' the form, then switches it to selection mode before the modal display.
    ''' </summary>
    Public Shadows Function ShowDialog() As DialogResult
        Me.Controls.Remove(Me.elemSel)
        Me.elemSel = New ucMagSel(Me.elemSel)
        Me.Controls.Add(Me.elemSel)
        Me.elemSel.InitSelectionMode()

        Return MyBase.ShowDialog()
    End Function

    Private Sub btImport_Click(sender As Object, e As EventArgs) Handles btImport.Click
        If gMagSelector.SelectedElemCount = 0 Then
            SyvozaMessage.Show(My.Resources.VousDevezSélectionnerAuMoinsUnMagasin, My.Resources.ImportBonsAuto)
            Return
        End If

        If Not UcDateOffre.IsValid OrElse Not UcDateValidite.IsValid Then
            SyvozaMessage.Show(My.Resources.CorrigezLesPlagesDeDatesNonValides, My.Resources.Erreur)
            Return
        End If

        ' Equal dates pass both checks. For example, an offer from 1 to 10 with validity from 1 to
        ' 31 is accepted, while validity ending on 9 is rejected.
        If UcDateValidite.EndDate < UcDateOffre.EndDate Then
            SyvozaMessage.Show(My.Resources.LaDateDeFinDeValiditéDoitÊtreAprèsLaDateDeFinDeLOffre, My.Resources.Erreur)
            Return
        End If

        If UcDateValidite.StartDate < UcDateOffre.StartDate Then
            SyvozaMessage.Show(My.Resources.LaDateDeDébutDeValiditéDoitÊtreAprèsLaDateDeDébutDeLOffre, My.Resources.Erreur)
            Return
        End If

        Dim fileName As String = cTools.GetOpenFileName(My.Resources.FichierDImport, My.Resources.FichierCSVCsvCsv)

        If fileName IsNot Nothing Then
            ' Never changes, so the first line read is always treated as a header and skipped.
            Dim firstLineHasLabel As Boolean = True
            Dim lineNum As Integer = 0
            Dim msg As New frmExtendedMessage
            Dim mags As List(Of Integer) = gMagSelector.SelectedElemListOfInt

            ' Maps an article id to its percentage. Only the first occurrence of an article is
            ' stored.
            Dim offresArt As Dictionary(Of Long, Decimal) = New Dictionary(Of Long, Decimal)

            Using dc As New dcFidelDataContext(gDBConfigMgr.cxString)
                Try
                    Using reader As New IO.StreamReader(fileName, System.Text.Encoding.UTF8)
                        While Not reader.EndOfStream
                            Dim line As String = reader.ReadLine

                            ' A blank line stops reading. Any lines after it are ignored, not just
                            ' skipped.
                            If line.Length = 0 Then
                                Exit While
                            End If

                            ' Counts only the lines that are read, and this number is the one used
                            ' in the error messages.
                            lineNum += 1
                            If lineNum = 1 And firstLineHasLabel Then
                                Continue While
                            End If

                            ' A line needs exactly two fields, so "123;10;x" is reported as
                            ' invalid.
                            Dim spl As String() = line.Split(";"c)
                            If spl.Length <> 2 Then
                                msg.AddLine(String.Format("Ligne {0} invalide", lineNum), frmExtendedMessage.MessageLevel.err)
                                Continue While
                            End If

                            Dim artId As Long
                            ' Codes of 12 or more characters (untrimmed) are matched against the
                            ' EAN barcode. Shorter codes go through CLng, and non-numeric text
                            ' there throws, which ends the import in the Catch.
                            If spl(0).Length >= 12 Then
                                artId = (From a In dc.Article Where a.codeB_EAN = spl(0).Trim Select a.id).FirstOrDefault
                            Else
                                artId = (From a In dc.Article Where a.id = CLng(spl(0).Trim) Select a.id).FirstOrDefault
                            End If

                            ' FirstOrDefault returns 0 when no article matches.
                            If artId = 0 Then
                                msg.AddLine(String.Format("Ligne {0}: Code {1} invalide", lineNum, spl(0)), frmExtendedMessage.MessageLevel.err)
                                Continue While
                            End If

                            ' A repeated article with the same percentage is accepted silently,
                            ' while a different percentage is reported. CDec follows the current
                            ' culture, and a value it cannot parse throws into the Catch.
                            If offresArt.ContainsKey(artId) AndAlso offresArt(artId) <> CDec(spl(1)) Then
                                msg.AddLine(String.Format("Ligne {0}: Code {1} en double dans le fichier", lineNum, spl(0)), frmExtendedMessage.MessageLevel.err)
                                Continue While
                            End If

                            If Not offresArt.ContainsKey(artId) Then
                                offresArt.Add(artId, CDec(spl(1)))
                            End If
                        End While
                    End Using
                Catch ex As Exception
                    ' A read error stops the import, and nothing gathered so far is saved.
                    SyvozaMessage.Show(String.Format("Exception ligne {0}", lineNum), ex.ToString, "Import bons auto")
                    Exit Sub
                End Try

                'check for existing offer in the same time range for one of the itms in the list
                For Each artId In offresArt.Keys
                    ' The three conditions cover the new start falling inside an existing offer,
                    ' the new end falling inside it, and an existing start falling inside the new
                    ' range. Together they catch any overlap. For example, an existing offer of
                    ' 5–15 against a new 1–20 is found only by the third condition.
                    Dim existingBon = (From b In dc.BonAchatAutomatique
                                       Where b.idArt = artId And
                                           mags.Contains(b.idMag) And
                                           ((Me.UcDateOffre.StartDate >= b.offreDebut And Me.UcDateOffre.StartDate <= b.offreFin) Or
                                            (Me.UcDateOffre.EndDate >= b.offreDebut And Me.UcDateOffre.EndDate <= b.offreFin) Or
                                            (b.offreDebut >= Me.UcDateOffre.StartDate And b.offreDebut <= Me.UcDateOffre.EndDate))
                                       Select b).FirstOrDefault

                    ' One conflict stops the import before any row is inserted.
                    If existingBon IsNot Nothing Then
                        SyvozaMessage.Show(String.Format("Import interrompu: l'article {0} a déjà une offre ({1}) pour ce magasin sur une période qui se croise.", artId, existingBon.label), "Erreur")
                        Exit Sub
                    End If
                Next

                ' Creates articles × stores rows. For example, 3 articles and 2 stores give 6
                ' rows, all sharing the same label and dates.
                For Each artOffers In offresArt
                    For Each mag In mags
                        dc.BonAchatAutomatique.InsertOnSubmit(New BonAchatAutomatique With {
                                                              .idArt = artOffers.Key,
                                                              .idMag = mag,
                                                              .offreDebut = UcDateOffre.StartDate,
                                                              .offreFin = UcDateOffre.EndDate,
                                                              .pourcentage = artOffers.Value,
                                                              .validiteDebut = UcDateValidite.StartDate,
                                                              .validiteFin = UcDateValidite.EndDate,
                                                              .label = tbLabel.Text
                                                             })
                    Next
                Next

                ' Nothing reaches the database before this call.
                dc.SubmitChanges()

                hasChanges = True
            End Using

            ' Rows from valid lines are already saved even when some lines were reported as
            ' errors.
            If msg.HasMessage Then
                msg.ShowDialog(My.Resources.ImportBonsAuto, My.Resources.DesErreurSeSontProduitesLorsDeLImport)
            Else
                SyvozaMessage.Show(My.Resources.ImportTerminé, My.Resources.ImportBonsAuto)
            End If
        End If
    End Sub


End Class
