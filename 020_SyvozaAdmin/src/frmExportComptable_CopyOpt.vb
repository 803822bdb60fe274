Imports Syvoza.slBase
Imports Syvoza.slTools

''' <summary>
''' Options pour la fonction "Copier" des exports comptables:
''' - Etendue de la copie: magasin courant / tous les magasins de la Face
''' - Incrément pour la colonne CompteGeneral
''' </summary>
''' <remarks></remarks>
Public Class frmExportComptable_CopyOpt
    Inherits frmBaseDlg


    ''' <summary>
    ''' True only for the all-stores option; rbNextMag starts checked, so the default is False.
    ''' </summary>
    Public ReadOnly Property ExtendCopy() As Boolean
        Get
            Return rbAllMags.Checked
        End Get
    End Property

    ''' <summary>
    ''' Zero when the box is unchecked or the trimmed text fails the integer check, so both cases
    ''' read the same.
    ''' </summary>
    Public ReadOnly Property Increment() As Integer
        Get
            If chkIncrement.Checked Then
                If (cTools.IsInteger(tbIncrement.Text.Trim)) Then
                    Return CType(tbIncrement.Text.Trim, Integer)
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End Get
    End Property

End Class
