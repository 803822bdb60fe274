' Chooses which label to print for a printing option and sends the job either to a file-format
' printer or to the label editor control. StartPrint resolves a label id from the station's
' defaults, or by creating the art-spe and colis labels from their default templates. An id of 0
' leads to PrintEtiqFile and any other id to PrintEtiqEditor. PrintEtiqEditor loads the label
' through a cEtiqManager, binds it to a ucEtiq and calls the print method that matches the option.
Imports Syvoza.slTools
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports System.Data.SqlClient

''' <summary>
''' Class that manage all the label printing
''' </summary>
Public Class cEtiqPrint

    ''' <summary>
    ''' Start the label filing according to the department
    ''' </summary>
    Public Shared Sub StartPrint(type As EtiqPrintOpt, previewMode As Boolean, showMagSelection As Boolean)
        Dim id As Integer

        Select Case type
            Case EtiqPrintOpt.Product
                If Not Utils.HasDefaultEtiq(typeEtiqEnum.product) Then
                    SyvozaMessage.Show(My.Resources.ErrorVeuillezDAbordSelectionnerUnFormatDEtiquetteAUtiliser, My.Resources.TitleImpressionEtiquettes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                ' For products, only the editor format yields a label id; any other format leaves
                ' id at 0, so printing goes through a file format.
                If slBase.defs.MyPoste.TypeFormatEtiqProduct = TypeFormatEtiq.Editeur Then
                    id = slBase.defs.MyPoste.DefaultProductEtiq
                End If
            Case EtiqPrintOpt.Fidel, EtiqPrintOpt.FidelUnitaire
                If Not Utils.HasDefaultEtiq(typeEtiqEnum.fidel) Then
                    SyvozaMessage.Show(My.Resources.ErrorVeuillezDAbordSelectionnerUnFormatDEtiquetteAUtiliserPourLesCartes,
                                       My.Resources.TitleImpressionEtiquettes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                id = slBase.defs.MyPoste.DefaultFidelEtiq

            Case EtiqPrintOpt.ArtSpe
                ' A result of 0 means no _ARTSPE label exists, so the default art-spe data is
                ' created and its template is copied under that name, and the copy's id is used.
                id = SqlUtils.GetIntegerFromBase("Select id FROM Etiq WHERE nom = '_ARTSPE'")
                If id = 0 Then
                    SqlUtils.ExecReturnProc("CreateDefaultArtSpeEtiqData", "idE", 0)
                    Using cmd As New cProcExec("CopyEtiq")
                        cmd.AddParam("srcName", "__ARTSPE__DEFAULT__")
                        cmd.AddParam("dstName", "_ARTSPE")
                        cmd.AddParam("idDest", 0, ParameterDirection.Output)
                        cmd.Exec()
                        id = cmd.IntParamValue("idDest")
                    End Using
                End If
            Case EtiqPrintOpt.Colis, EtiqPrintOpt.ColisUnitaire
                ' Without a default colis label, _COLIS is created from its template only when it
                ' does not exist yet; if it already exists the user is told to pick a format and
                ' printing stops.
                If Not Utils.HasDefaultEtiq(typeEtiqEnum.colis) Then
                    If SqlUtils.GetIntegerFromBase("Select id FROM Etiq WHERE nom = '_COLIS'") = 0 Then
                        SqlUtils.ExecReturnProc("CreateDefaultColisEtiqData", "idE", 0)
                        Using cmd As New cProcExec("CopyEtiq")
                            cmd.AddParam("srcName", "__COLIS__DEFAULT__")
                            cmd.AddParam("dstName", "_COLIS")
                            cmd.AddParam("idDest", 0, ParameterDirection.Output)
                            cmd.Exec()
                            id = cmd.IntParamValue("idDest")
                        End Using
                    Else
                        SyvozaMessage.Show(My.Resources.VeuillezDAbordSélectionnerUnFormatDÉtiquettesÀUtiliserPourLesColis,
                                       My.Resources.TitleImpressionEtiquettes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                Else
                    id = slBase.defs.MyPoste.DefaultColisEtiq
                End If
        End Select

        ' Whatever the option, an id still at 0 here prints through the file format; this includes
        ' a fidel station default of 0.
        If id = 0 Then
            PrintEtiqFile(showMagSelection)
        Else
            PrintEtiqEditor(type, previewMode, showMagSelection, id)
        End If
    End Sub

    Private Shared Sub PrintEtiqFile(showMagSelection As Boolean)
        Dim printer As New cEtiqFileFormatPrint()
        ' The file format always comes from the station's product setting, and nothing prints when
        ' Initialize returns False.
        If printer.Initialize(slBase.defs.MyPoste.DefaultProductEtiqFileFormat) Then
            printer.StartPrint(showMagSelection)
        End If
    End Sub

    Private Shared Sub PrintEtiqEditor(type As EtiqPrintOpt, previewMode As Boolean, showMagSelection As Boolean, etiqId As Integer)
        Dim etiq As cEtiq

        Using etiqMgr As New cEtiqManager(typeEtiqEnum.Aucun)
            Try
                etiq = etiqMgr.LoadEtiq(etiqId)
            Catch ex As Exception
                SyvozaMessage.Show(My.Resources.ErrorLeFormatDEtiquetteParDefautEstIntrouvableVeuillezEn, My.Resources.TitleImpressionEtiquettes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                Select Case type
                    Case EtiqPrintOpt.Product
                        slBase.defs.MyPoste.DefaultProductEtiq = 0
                    Case EtiqPrintOpt.Fidel, EtiqPrintOpt.FidelUnitaire
                        slBase.defs.MyPoste.DefaultFidelEtiq = 0
                End Select
                Exit Sub
            End Try
            Using etiqControl As New ucEtiq()
                ' The cEtiqManager and the control are both disposed by the Using blocks, even on
                ' this early Return.
                If Not etiqControl.Initialize(etiq) Then
                    SyvozaMessage.Show(My.Resources.ErrorLeFormatDEtiquettesEstIntrouvableEssayezDeRelancerL,
                                   My.Resources.TitleImpressionEtiquettes, SyvozaMessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End If
                ' Fidel and FidelUnitaire share one method that receives the option, while each
                ' colis option has its own method.
                Select Case type
                    Case EtiqPrintOpt.Product
                        etiqControl.EtiqPrintProduct(previewMode, showMagSelection)
                    Case EtiqPrintOpt.FidelUnitaire, EtiqPrintOpt.Fidel
                        etiqControl.EtiqPrintFidel(previewMode, type)
                    Case EtiqPrintOpt.ArtSpe
                        etiqControl.EtiqPrintArtSpe(previewMode)
                    Case EtiqPrintOpt.ColisUnitaire
                        etiqControl.EtiqPrintPlancheColis(previewMode)
                    Case EtiqPrintOpt.Colis
                        etiqControl.EtiqPrintColis(previewMode, showMagSelection)
                End Select
            End Using
        End Using
    End Sub
End Class
