' Options dialog that edits the current station's label print sort order and its grouping-by-store
' flag, both held in slBase.defs.MyPoste. Load copies the stored values into the radio buttons and
' the checkbox. Only the OK click writes the chosen values back.
Imports Syvoza.slBase

Public Class frmOptEtiqSort

    ''' ******************************************************************************************
    ''' <summary>
    ''' chargement de la boite de dialogue
    ''' initialisation des boutons d'option 
    ''' </summary>
    ''' ******************************************************************************************

    Private Sub frmOptEtiqSort_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MyBase.SetIcon(My.Resources.EtiqOpt_16)
        ' On a checkout station (IsCaisse) the grouping checkbox is hidden and its checked state
        ' is not loaded.
        If slBase.defs.MyPoste.IsCaisse Then
            chkGroupByMag.Visible = False
        Else
            chkGroupByMag.Checked = slBase.defs.MyPoste.PrintEtiqGroupByMag
        End If
        Select Case CType(slBase.defs.MyPoste.PrintEtiqSort, PrintEtiqSort)
            ' An undefined sort is shown with the same button as idArt, the article code choice.
            Case PrintEtiqSort.undefined, PrintEtiqSort.idArt
                rbCode.Checked = True
            Case PrintEtiqSort.id
                rbId.Checked = True
            Case PrintEtiqSort.model
                rbMod.Checked = True
            Case PrintEtiqSort.fourn
                rbFourn.Checked = True
            Case PrintEtiqSort.cat
                rbCat.Checked = True
        End Select
    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click
        ' Grouping is saved only when IsCentral is true. On any other station the checkbox value
        ' is ignored.
        If slBase.defs.MyPoste.IsCentral Then slBase.defs.MyPoste.PrintEtiqGroupByMag = chkGroupByMag.Checked

        ' The first checked button wins, and Exit Sub skips the remaining tests. If no button is
        ' checked, PrintEtiqSort keeps its previous value.
        If rbId.Checked = True Then slBase.defs.MyPoste.PrintEtiqSort = PrintEtiqSort.id : Exit Sub
        If rbCode.Checked = True Then slBase.defs.MyPoste.PrintEtiqSort = PrintEtiqSort.idArt : Exit Sub
        If rbMod.Checked = True Then slBase.defs.MyPoste.PrintEtiqSort = PrintEtiqSort.model : Exit Sub
        If rbCat.Checked = True Then slBase.defs.MyPoste.PrintEtiqSort = PrintEtiqSort.cat : Exit Sub
        If rbFourn.Checked = True Then slBase.defs.MyPoste.PrintEtiqSort = PrintEtiqSort.fourn : Exit Sub
    End Sub
End Class
