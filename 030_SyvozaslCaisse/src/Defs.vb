''' <summary>
''' The till's shared managers, set up by the program that starts the till (013 frmCaisse2 Load,
''' 001 frmDetail) and used by the till screens.
''' </summary>
Public Module Defs

    Public gVendeurMgr As cVendeurMgr
    Public gDetaxeMgr As cDetaxeMgr
    Public gCaisseRecap As cBaseCaisseRecap
    Public gArtSpecialDataMgr As cArticleSpecialMgr
    Public caisseDataMgr As cCaisseDataMgr
    Public gVenteAssistDataMgr As ucVenteAssistDataMgr
    Public caisseBackup As cBaseCaisseBackup

    ''' <summary>Folder of the offline files (vt*.dat, Dep*.dat, ...), beside the program.</summary>
    Public ReadOnly Property LocalDataPath As String
        Get
            Return System.IO.Path.Combine(Application.StartupPath, "Data")
        End Get
    End Property

    ''' <summary>The full recap of the day's register, shown and printed on demand.</summary>
    Public Sub RecapCaisse()
        If gCaisseRecap Is Nothing Then Exit Sub
        If SyvozaMessage.Show(gCaisseRecap.GetRecap(False), "Voulez-vous imprimer ?", "Récapitulatif de caisse", SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
            gCaisseRecap.PrintRecap(False)
        End If
    End Sub

End Module
