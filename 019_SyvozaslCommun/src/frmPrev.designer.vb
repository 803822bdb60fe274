<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrev
    Inherits Syvoza.slBase.frmBaseDlg

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrev))
        Me.previewCtrl = New C1.Win.C1Preview.C1PrintPreviewControl()
        CType(Me.previewCtrl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.previewCtrl.SuspendLayout()
        Me.SuspendLayout()
        '
        'previewCtrl
        '
        Me.previewCtrl.AvailablePreviewActions = CType(1886519050, C1.Win.C1Preview.C1PreviewActionFlags)
        resources.ApplyResources(Me.previewCtrl, "previewCtrl")
        Me.previewCtrl.ImageSet = CType(4, C1.Win.C1Preview.ImageSetEnum)
        Me.previewCtrl.Name = "previewCtrl"
        Me.previewCtrl.OutlineViewCaption = "Arborescence"
        resources.ApplyResources(Me.previewCtrl.PreviewOutlineView, "previewCtrl.OutlineView")
        Me.previewCtrl.PreviewOutlineView.Name = "OutlineView"
        Me.previewCtrl.PreviewPane.ExportOptions.Content = New C1.Win.C1Preview.ExporterOptions() {New C1.Win.C1Preview.ExporterOptions("C1dExportProvider", "C1.C1Preview.Export.C1dOptionsForm", False, False, False),
        New C1.Win.C1Preview.ExporterOptions("PdfExportProvider", "Syvoza.slCommun.frmExportPDF", True, True, True),
        New C1.Win.C1Preview.ExporterOptions("DocxExportProvider", "Syvoza.slCommun.frmExportDocx", True, True, True),
        New C1.Win.C1Preview.ExporterOptions("XlsExportProvider", "Syvoza.slCommun.frmExportXLS", True, True, True),
        New C1.Win.C1Preview.ExporterOptions("XlsxExportProvider", "Syvoza.slCommun.frmExportXlsx", True, True, True),
        New C1.Win.C1Preview.ExporterOptions("EmfExportProvider", "C1.C1Preview.Export.EmfOptionsForm", False, True, True),
        New C1.Win.C1Preview.ExporterOptions("TiffExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True),
        New C1.Win.C1Preview.ExporterOptions("PngExportProvider", "Syvoza.slCommun.frmExportImage", True, True, True),
        New C1.Win.C1Preview.ExporterOptions("JpegExportProvider", "Syvoza.slCommun.frmExportImage", True, True, True),
        New C1.Win.C1Preview.ExporterOptions("GifExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True),
        New C1.Win.C1Preview.ExporterOptions("BmpExportProvider", "C1.C1Preview.Export.ImagesOptionsForm", False, True, True),
        New C1.Win.C1Preview.ExporterOptions("HtmlExportProvider", "Syvoza.slCommun.frmExportHTML", True, True, True)}
        Me.previewCtrl.PreviewPane.HideMargins = C1.Win.C1Preview.HideMarginsFlags.None
        Me.previewCtrl.PreviewPane.IntegrateExternalTools = True
        Me.previewCtrl.PreviewPane.PrintingLayout = True
        Me.previewCtrl.PreviewPane.PrintOptions.AutoPaperSource = True
        Me.previewCtrl.PreviewPane.PrintOptions.CenterPage = False
        Me.previewCtrl.PreviewPane.PrintOptions.PageScaling = CType(0, C1.C1Preview.PageScalingEnum)
        Me.previewCtrl.PreviewPane.ShowRulers = C1.Win.C1Preview.ShowRulersFlags.None
        resources.ApplyResources(Me.previewCtrl.PreviewPane, "previewCtrl.PreviewPane")
        resources.ApplyResources(Me.previewCtrl.PreviewTextSearchPanel, "previewCtrl.PreviewTextSearchPanel")
        Me.previewCtrl.PreviewTextSearchPanel.FindWhatText = "Rechercher:"
        Me.previewCtrl.PreviewTextSearchPanel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.previewCtrl.PreviewTextSearchPanel.HideButtonText = "Masquer"
        Me.previewCtrl.PreviewTextSearchPanel.MatchCaseText = "Respect de la casse"
        Me.previewCtrl.PreviewTextSearchPanel.MatchWordText = "Mot entier"
        Me.previewCtrl.PreviewTextSearchPanel.MinimumSize = New System.Drawing.Size(180, 240)
        Me.previewCtrl.PreviewTextSearchPanel.Name = "PreviewTextSearchPanel"
        Me.previewCtrl.PreviewTextSearchPanel.SearchButtonText = "Chercher"
        Me.previewCtrl.PreviewTextSearchPanel.SearchUpText = "Vers le haut"
        Me.previewCtrl.PreviewTextSearchPanel.TextCaptionText = "Texte"
        resources.ApplyResources(Me.previewCtrl.PreviewThumbnailView, "previewCtrl.ThumbnailView")
        Me.previewCtrl.PreviewThumbnailView.Name = "ThumbnailView"
        Me.previewCtrl.PreviewThumbnailView.UseImageAsThumbnail = False
        Me.previewCtrl.ToolBars.File.Open.Image = CType(resources.GetObject("previewCtrl.ToolBars.File.Open.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.File.Open.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.File.Open.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.File.Open.Name = "btnFileOpen"
        Me.previewCtrl.ToolBars.File.Open.Size = CType(resources.GetObject("previewCtrl.ToolBars.File.Open.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.File.Open.Tag = "C1PreviewActionEnum.FileOpen"
        Me.previewCtrl.ToolBars.File.Open.ToolTipText = resources.GetString("previewCtrl.ToolBars.File.Open.ToolTipText")
        Me.previewCtrl.ToolBars.File.Open.Visible = CType(resources.GetObject("previewCtrl.ToolBars.File.Open.Visible"), Boolean)
        Me.previewCtrl.ToolBars.File.PageSetup.Image = CType(resources.GetObject("previewCtrl.ToolBars.File.PageSetup.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.File.PageSetup.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.File.PageSetup.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.File.PageSetup.Name = "btnPageSetup"
        Me.previewCtrl.ToolBars.File.PageSetup.Size = CType(resources.GetObject("previewCtrl.ToolBars.File.PageSetup.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.File.PageSetup.Tag = "C1PreviewActionEnum.PageSetup"
        Me.previewCtrl.ToolBars.File.PageSetup.ToolTipText = resources.GetString("previewCtrl.ToolBars.File.PageSetup.ToolTipText")
        Me.previewCtrl.ToolBars.File.PageSetup.Visible = CType(resources.GetObject("previewCtrl.ToolBars.File.PageSetup.Visible"), Boolean)
        Me.previewCtrl.ToolBars.File.Print.Image = CType(resources.GetObject("previewCtrl.ToolBars.File.Print.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.File.Print.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.File.Print.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.File.Print.Name = "btnPrint"
        Me.previewCtrl.ToolBars.File.Print.Size = CType(resources.GetObject("previewCtrl.ToolBars.File.Print.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.File.Print.Tag = "C1PreviewActionEnum.Print"
        Me.previewCtrl.ToolBars.File.Print.ToolTipText = resources.GetString("previewCtrl.ToolBars.File.Print.ToolTipText")
        Me.previewCtrl.ToolBars.File.Reflow.Image = CType(resources.GetObject("previewCtrl.ToolBars.File.Reflow.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.File.Reflow.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.File.Reflow.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.File.Reflow.Name = "btnReflow"
        Me.previewCtrl.ToolBars.File.Reflow.Size = CType(resources.GetObject("previewCtrl.ToolBars.File.Reflow.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.File.Reflow.Tag = "C1PreviewActionEnum.Reflow"
        Me.previewCtrl.ToolBars.File.Reflow.ToolTipText = resources.GetString("previewCtrl.ToolBars.File.Reflow.ToolTipText")
        Me.previewCtrl.ToolBars.File.Reflow.Visible = CType(resources.GetObject("previewCtrl.ToolBars.File.Reflow.Visible"), Boolean)
        Me.previewCtrl.ToolBars.File.Save.Image = CType(resources.GetObject("previewCtrl.ToolBars.File.Save.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.File.Save.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.File.Save.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.File.Save.Name = "btnFileSave"
        Me.previewCtrl.ToolBars.File.Save.Size = CType(resources.GetObject("previewCtrl.ToolBars.File.Save.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.File.Save.Tag = "C1PreviewActionEnum.FileSave"
        Me.previewCtrl.ToolBars.File.Save.ToolTipText = resources.GetString("previewCtrl.ToolBars.File.Save.ToolTipText")
        Me.previewCtrl.ToolBars.Navigation.GoFirst.Image = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.GoFirst.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Navigation.GoFirst.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.GoFirst.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Navigation.GoFirst.Name = "btnGoFirst"
        Me.previewCtrl.ToolBars.Navigation.GoFirst.Size = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.GoFirst.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Navigation.GoFirst.Tag = "C1PreviewActionEnum.GoFirst"
        Me.previewCtrl.ToolBars.Navigation.GoFirst.ToolTipText = resources.GetString("previewCtrl.ToolBars.Navigation.GoFirst.ToolTipText")
        Me.previewCtrl.ToolBars.Navigation.GoLast.Image = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.GoLast.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Navigation.GoLast.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.GoLast.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Navigation.GoLast.Name = "btnGoLast"
        Me.previewCtrl.ToolBars.Navigation.GoLast.Size = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.GoLast.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Navigation.GoLast.Tag = "C1PreviewActionEnum.GoLast"
        Me.previewCtrl.ToolBars.Navigation.GoLast.ToolTipText = resources.GetString("previewCtrl.ToolBars.Navigation.GoLast.ToolTipText")
        Me.previewCtrl.ToolBars.Navigation.GoNext.Image = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.GoNext.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Navigation.GoNext.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.GoNext.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Navigation.GoNext.Name = "btnGoNext"
        Me.previewCtrl.ToolBars.Navigation.GoNext.Size = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.GoNext.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Navigation.GoNext.Tag = "C1PreviewActionEnum.GoNext"
        Me.previewCtrl.ToolBars.Navigation.GoNext.ToolTipText = resources.GetString("previewCtrl.ToolBars.Navigation.GoNext.ToolTipText")
        Me.previewCtrl.ToolBars.Navigation.GoPrev.Image = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.GoPrev.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Navigation.GoPrev.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.GoPrev.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Navigation.GoPrev.Name = "btnGoPrev"
        Me.previewCtrl.ToolBars.Navigation.GoPrev.Size = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.GoPrev.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Navigation.GoPrev.Tag = "C1PreviewActionEnum.GoPrev"
        Me.previewCtrl.ToolBars.Navigation.GoPrev.ToolTipText = resources.GetString("previewCtrl.ToolBars.Navigation.GoPrev.ToolTipText")
        Me.previewCtrl.ToolBars.Navigation.HistoryNext.Image = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.HistoryNext.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Navigation.HistoryNext.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.HistoryNext.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Navigation.HistoryNext.Name = "btnHistoryNext"
        Me.previewCtrl.ToolBars.Navigation.HistoryNext.Size = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.HistoryNext.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Navigation.HistoryNext.Tag = "C1PreviewActionEnum.HistoryNext"
        Me.previewCtrl.ToolBars.Navigation.HistoryNext.ToolTipText = resources.GetString("previewCtrl.ToolBars.Navigation.HistoryNext.ToolTipText")
        Me.previewCtrl.ToolBars.Navigation.HistoryNext.Visible = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.HistoryNext.Visible"), Boolean)
        Me.previewCtrl.ToolBars.Navigation.HistoryPrev.Image = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.HistoryPrev.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Navigation.HistoryPrev.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.HistoryPrev.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Navigation.HistoryPrev.Name = "btnHistoryPrev"
        Me.previewCtrl.ToolBars.Navigation.HistoryPrev.Size = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.HistoryPrev.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Navigation.HistoryPrev.Tag = "C1PreviewActionEnum.HistoryPrev"
        Me.previewCtrl.ToolBars.Navigation.HistoryPrev.ToolTipText = resources.GetString("previewCtrl.ToolBars.Navigation.HistoryPrev.ToolTipText")
        Me.previewCtrl.ToolBars.Navigation.HistoryPrev.Visible = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.HistoryPrev.Visible"), Boolean)
        Me.previewCtrl.ToolBars.Navigation.LblOfPages.Name = "lblOfPages"
        Me.previewCtrl.ToolBars.Navigation.LblOfPages.Size = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.LblOfPages.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Navigation.LblOfPages.Tag = "C1PreviewActionEnum.GoPageCount"
        Me.previewCtrl.ToolBars.Navigation.LblOfPages.Text = resources.GetString("previewCtrl.ToolBars.Navigation.LblOfPages.Text")
        Me.previewCtrl.ToolBars.Navigation.LblPage.Name = "lblPage"
        Me.previewCtrl.ToolBars.Navigation.LblPage.Size = CType(resources.GetObject("previewCtrl.ToolBars.Navigation.LblPage.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Navigation.LblPage.Tag = "C1PreviewActionEnum.GoPageLabel"
        Me.previewCtrl.ToolBars.Navigation.LblPage.Text = resources.GetString("previewCtrl.ToolBars.Navigation.LblPage.Text")
        Me.previewCtrl.ToolBars.Navigation.ToolTipPageNo = Nothing
        Me.previewCtrl.ToolBars.Page.Continuous.Checked = True
        Me.previewCtrl.ToolBars.Page.Continuous.CheckState = System.Windows.Forms.CheckState.Checked
        Me.previewCtrl.ToolBars.Page.Continuous.Image = CType(resources.GetObject("previewCtrl.ToolBars.Page.Continuous.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Page.Continuous.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Page.Continuous.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Page.Continuous.Name = "btnPageContinuous"
        Me.previewCtrl.ToolBars.Page.Continuous.Size = CType(resources.GetObject("previewCtrl.ToolBars.Page.Continuous.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Page.Continuous.Tag = "C1PreviewActionEnum.PageContinuous"
        Me.previewCtrl.ToolBars.Page.Continuous.ToolTipText = resources.GetString("previewCtrl.ToolBars.Page.Continuous.ToolTipText")
        Me.previewCtrl.ToolBars.Page.Facing.Image = CType(resources.GetObject("previewCtrl.ToolBars.Page.Facing.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Page.Facing.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Page.Facing.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Page.Facing.Name = "btnPageFacing"
        Me.previewCtrl.ToolBars.Page.Facing.Size = CType(resources.GetObject("previewCtrl.ToolBars.Page.Facing.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Page.Facing.Tag = "C1PreviewActionEnum.PageFacing"
        Me.previewCtrl.ToolBars.Page.Facing.ToolTipText = resources.GetString("previewCtrl.ToolBars.Page.Facing.ToolTipText")
        Me.previewCtrl.ToolBars.Page.FacingContinuous.Image = CType(resources.GetObject("previewCtrl.ToolBars.Page.FacingContinuous.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Page.FacingContinuous.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Page.FacingContinuous.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Page.FacingContinuous.Name = "btnPageFacingContinuous"
        Me.previewCtrl.ToolBars.Page.FacingContinuous.Size = CType(resources.GetObject("previewCtrl.ToolBars.Page.FacingContinuous.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Page.FacingContinuous.Tag = "C1PreviewActionEnum.PageFacingContinuous"
        Me.previewCtrl.ToolBars.Page.FacingContinuous.ToolTipText = resources.GetString("previewCtrl.ToolBars.Page.FacingContinuous.ToolTipText")
        Me.previewCtrl.ToolBars.Page.Single.Image = CType(resources.GetObject("previewCtrl.ToolBars.Page.Single.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Page.Single.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Page.Single.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Page.Single.Name = "btnPageSingle"
        Me.previewCtrl.ToolBars.Page.Single.Size = CType(resources.GetObject("previewCtrl.ToolBars.Page.Single.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Page.Single.Tag = "C1PreviewActionEnum.PageSingle"
        Me.previewCtrl.ToolBars.Page.Single.ToolTipText = resources.GetString("previewCtrl.ToolBars.Page.Single.ToolTipText")
        Me.previewCtrl.ToolBars.Text.Find.Image = CType(resources.GetObject("previewCtrl.ToolBars.Text.Find.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Text.Find.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Text.Find.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Text.Find.Name = "btnFind"
        Me.previewCtrl.ToolBars.Text.Find.Size = CType(resources.GetObject("previewCtrl.ToolBars.Text.Find.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Text.Find.Tag = "C1PreviewActionEnum.Find"
        Me.previewCtrl.ToolBars.Text.Find.ToolTipText = resources.GetString("previewCtrl.ToolBars.Text.Find.ToolTipText")
        Me.previewCtrl.ToolBars.Text.Hand.Checked = True
        Me.previewCtrl.ToolBars.Text.Hand.CheckState = System.Windows.Forms.CheckState.Checked
        Me.previewCtrl.ToolBars.Text.Hand.Image = CType(resources.GetObject("previewCtrl.ToolBars.Text.Hand.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Text.Hand.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Text.Hand.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Text.Hand.Name = "btnHandTool"
        Me.previewCtrl.ToolBars.Text.Hand.Size = CType(resources.GetObject("previewCtrl.ToolBars.Text.Hand.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Text.Hand.Tag = "C1PreviewActionEnum.HandTool"
        Me.previewCtrl.ToolBars.Text.Hand.ToolTipText = resources.GetString("previewCtrl.ToolBars.Text.Hand.ToolTipText")
        Me.previewCtrl.ToolBars.Text.SelectText.Image = CType(resources.GetObject("previewCtrl.ToolBars.Text.SelectText.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Text.SelectText.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Text.SelectText.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Text.SelectText.Name = "btnSelectTextTool"
        Me.previewCtrl.ToolBars.Text.SelectText.Size = CType(resources.GetObject("previewCtrl.ToolBars.Text.SelectText.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Text.SelectText.Tag = "C1PreviewActionEnum.SelectTextTool"
        Me.previewCtrl.ToolBars.Text.SelectText.ToolTipText = resources.GetString("previewCtrl.ToolBars.Text.SelectText.ToolTipText")
        Me.previewCtrl.ToolBars.Zoom.DropZoomFactor.Name = "dropZoomFactor"
        Me.previewCtrl.ToolBars.Zoom.DropZoomFactor.Size = CType(resources.GetObject("previewCtrl.ToolBars.Zoom.DropZoomFactor.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Zoom.DropZoomFactor.Tag = "C1PreviewActionEnum.ZoomFactor"
        Me.previewCtrl.ToolBars.Zoom.ToolTipZoomFactor = Nothing
        Me.previewCtrl.ToolBars.Zoom.ZoomIn.Image = CType(resources.GetObject("previewCtrl.ToolBars.Zoom.ZoomIn.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Zoom.ZoomIn.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Zoom.ZoomIn.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Zoom.ZoomIn.Name = "btnZoomIn"
        Me.previewCtrl.ToolBars.Zoom.ZoomIn.Size = CType(resources.GetObject("previewCtrl.ToolBars.Zoom.ZoomIn.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Zoom.ZoomIn.Tag = "C1PreviewActionEnum.ZoomIn"
        Me.previewCtrl.ToolBars.Zoom.ZoomIn.ToolTipText = resources.GetString("previewCtrl.ToolBars.Zoom.ZoomIn.ToolTipText")
        Me.previewCtrl.ToolBars.Zoom.ZoomOut.Image = CType(resources.GetObject("previewCtrl.ToolBars.Zoom.ZoomOut.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Zoom.ZoomOut.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Zoom.ZoomOut.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Zoom.ZoomOut.Name = "btnZoomOut"
        Me.previewCtrl.ToolBars.Zoom.ZoomOut.Size = CType(resources.GetObject("previewCtrl.ToolBars.Zoom.ZoomOut.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Zoom.ZoomOut.Tag = "C1PreviewActionEnum.ZoomOut"
        Me.previewCtrl.ToolBars.Zoom.ZoomOut.ToolTipText = resources.GetString("previewCtrl.ToolBars.Zoom.ZoomOut.ToolTipText")
        Me.previewCtrl.ToolBars.Zoom.ZoomTool.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.previewCtrl.ToolBars.Zoom.ZoomInTool, Me.previewCtrl.ToolBars.Zoom.ZoomOutTool})
        Me.previewCtrl.ToolBars.Zoom.ZoomTool.Image = CType(resources.GetObject("previewCtrl.ToolBars.Zoom.ZoomTool.Image"), System.Drawing.Image)
        Me.previewCtrl.ToolBars.Zoom.ZoomTool.ImageTransparentColor = CType(resources.GetObject("previewCtrl.ToolBars.Zoom.ZoomTool.ImageTransparentColor"), System.Drawing.Color)
        Me.previewCtrl.ToolBars.Zoom.ZoomTool.Name = "btnZoomTool"
        Me.previewCtrl.ToolBars.Zoom.ZoomTool.Size = CType(resources.GetObject("previewCtrl.ToolBars.Zoom.ZoomTool.Size"), System.Drawing.Size)
        Me.previewCtrl.ToolBars.Zoom.ZoomTool.Tag = "C1PreviewActionEnum.ZoomInTool"
        Me.previewCtrl.ToolBars.Zoom.ZoomTool.ToolTipText = resources.GetString("previewCtrl.ToolBars.Zoom.ZoomTool.ToolTipText")
        Me.previewCtrl.ToolBars.Zoom.ZoomTool.Visible = CType(resources.GetObject("previewCtrl.ToolBars.Zoom.ZoomTool.Visible"), Boolean)
        '
        'frmPrev
        '
        resources.ApplyResources(Me, "$this")
        Me.BackgroundColor = System.Drawing.Color.DarkGray
        Me.Controls.Add(Me.previewCtrl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.Name = "frmPrev"
        Me.VisualStyleHolder = CType(1, C1.Win.C1Ribbon.VisualStyle)
        CType(Me.previewCtrl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.previewCtrl.ResumeLayout(False)
        Me.previewCtrl.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents previewCtrl As C1.Win.C1Preview.C1PrintPreviewControl
End Class
