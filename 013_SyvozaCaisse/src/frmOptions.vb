' Declares the designer half of an options dialog built on frmBaseDlg, holding fields for mail
' ticket subject and message boxes, a logo file selector, printer and payment-terminal radio
' buttons with their option controls, and checkboxes. Option Strict On makes narrowing conversions
' and late binding compile errors in this file.
Option Strict On


#Region "Imports"

Imports System.IO.Ports
Imports System.Drawing.Printing
Imports Microsoft.Win32

Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slTools
Imports Syvoza.slCaisse

#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOptions
    Inherits Syvoza.slBase.frmBaseDlg

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods in any part of this partial class attach to these controls' events
    ''' through Handles clauses.
    ''' </summary>
    Friend WithEvents chkSaisieQuantite As System.Windows.Forms.CheckBox
    Friend WithEvents btMail As System.Windows.Forms.Button
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents tbMailTicketMessage As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents tbMailTicketSubject As System.Windows.Forms.TextBox
    Friend WithEvents ucLogoFileSelector As Syvoza.slTools.ucFileSelector
    Friend WithEvents rbFiscalPrinter As System.Windows.Forms.RadioButton
    Friend WithEvents UcFiscalPrinterOptions As Syvoza.Caisse.ucFiscalPrinterOptions
    Friend WithEvents chkBlocageDeplacement As System.Windows.Forms.CheckBox
    Friend WithEvents rbTPEIP As System.Windows.Forms.RadioButton
    Friend WithEvents rbTPESerie As System.Windows.Forms.RadioButton
    Friend WithEvents UcIPTPEOpt As Syvoza.slCaisse.ucIPTPEOptions

    ''' <summary>
    ''' Starts False; being Private, it is visible to every part of the partial class but not
    ''' outside it.
    ''' </summary>
    Private mustReboot As Boolean
End Class
