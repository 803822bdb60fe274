Partial Public Class frmArticleRecherche
    Inherits Global.Syvoza.slBaseGrid.frmBaseRech

    Friend WithEvents tbFirstCB As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbLastCB As C1.Win.C1Input.C1TextBox
    Friend WithEvents UcProdFilter1 As Global.Syvoza.slStVt.ucBaseProdFilter
    Friend WithEvents btRevente As System.Windows.Forms.Button
    Friend WithEvents btModifPrix As System.Windows.Forms.Button
    Friend WithEvents cbCumul As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btPrintEtiq As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbGroupement As System.Windows.Forms.ComboBox
    Friend WithEvents lblVisu As System.Windows.Forms.Label
    Friend WithEvents cbVisualisation As System.Windows.Forms.ComboBox
    Friend WithEvents DSStockArt As C1.Data.C1DataSet
    Friend WithEvents dvArt As C1.Data.C1DataView
    Friend WithEvents dvArtCoul As C1.Data.C1DataView
    Friend WithEvents DSZoomStock As C1.Data.C1DataSet
    Friend WithEvents dvZoomStock As C1.Data.C1DataView
    Friend WithEvents dvRechStock As C1.Data.C1DataView
    Friend WithEvents dvRechModEffacables As C1.Data.C1DataView
    Friend WithEvents dvArtEffacables As C1.Data.C1DataView
    Friend WithEvents dvArtCoulEffacables As C1.Data.C1DataView
    Friend WithEvents dvArtEffaces As C1.Data.C1DataView
    Friend WithEvents dvArtCoulEffaces As C1.Data.C1DataView
    Friend WithEvents dvRechModEffaces As C1.Data.C1DataView
    Friend WithEvents btPostFilter As System.Windows.Forms.Button
    ''' <summary>
    ''' Unlike the Friend controls, ucStock is Private, so only code inside this class can reach it;
    ''' WithEvents still lets Handles clauses bind to its events.
    ''' </summary>
    Private WithEvents ucStock As ucCTLStock

    ''' <summary>
    ''' CInt converts SelectedValue, and CType then casts it to the enum without checking that it is
    ''' a defined member, so a value such as 7 comes through as VisuPrixEnum 7. With no selection,
    ''' SelectedValue is Nothing and CInt gives 0.
    ''' </summary>
    Private ReadOnly Property CurrentVisu As frmArticleRecherche.VisuPrixEnum
        Get
            Return CType(CInt(cbVisualisation.SelectedValue), frmArticleRecherche.VisuPrixEnum)
        End Get
    End Property

    ''' <summary>
    ''' This uses the same conversion for cbCumul. A SelectedValue that cannot become an Integer,
    ''' such as a DataRowView when ValueMember is unset, makes CInt throw InvalidCastException.
    ''' </summary>
    Private ReadOnly Property CurrentCumul As frmArticleRecherche.CumulEnum
        Get
            Return CType(CInt(cbCumul.SelectedValue), frmArticleRecherche.CumulEnum)
        End Get
    End Property

    ''' <summary>
    ''' This uses the same pattern for cbFilterQtt, so its items must carry integer values that
    ''' match FiltreQttEnum.
    ''' </summary>
    Private ReadOnly Property CurrentQttFilter As frmArticleRecherche.FiltreQttEnum
        Get
            Return CType(CInt(cbFilterQtt.SelectedValue), frmArticleRecherche.FiltreQttEnum)
        End Get
    End Property
End Class
