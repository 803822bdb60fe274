' Designer-side part of a search form built on a base search form: it releases designer components
' on disposal and declares the fields the form's other code shares, such as a data view, print and
' group identifiers, a fill flag and two dialog references.
Imports Syvoza.slTools
Imports Syvoza.slCommun
Imports C1.Win.C1FlexGrid

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmArticleRecherche
    Inherits Syvoza.slBaseGrid.frmBaseRech

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit dispose, and only when the designer
            ' created the container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form still disposes even if releasing components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private currentDV As C1.Data.C1DataView
    Private idModPrint As Integer
    Private idCoulPrint As Integer
    Private PRFilled As Boolean
    Private idGroup As Integer

#Region " Properties "
#End Region

#Region " Filters "
#End Region

#Region " Member "
    Private PHLAutoFileName As String
    Private frmPrix As frmModifPrix
    Private frmPVR As frmPVRevente
#End Region

End Class
