Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slSQL
Imports Syvoza.slTools
Imports C1.Win.C1Command
Imports Syvoza.slConnect
Imports System.Math
Imports Syvoza.slFidele
Imports Syvoza.slConnect.ConnectBase
Imports System.Xml.Serialization
Imports Syvoza.slDosExec
Imports Syvoza.slAzureInterface
Imports Syvoza.slConfigMgr

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmOptions
    Inherits Syvoza.slBase.frmBaseDlg

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The Windows Forms designer regenerates this region, so hand edits to these declarations
    ''' can be lost on the next designer save; add hand-written fields after the region instead.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each Friend WithEvents field can be reached from anywhere in the assembly. WithEvents lets
    ''' any part of this partial class attach handlers with a Handles clause. Assigning a different
    ''' control to such a field moves those handlers from the old instance to the new one, so
    ''' replacing a control at run time keeps its handlers wired.
    ''' </summary>
    Friend WithEvents tbLicense As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    ''' <summary>
    ''' btOK and btCancel are plain Buttons. The form closes with a DialogResult from them only if
    ''' their DialogResult property, or the form's AcceptButton and CancelButton, are set.
    ''' </summary>
    Friend WithEvents btOK As System.Windows.Forms.Button
    Friend WithEvents btCancel As System.Windows.Forms.Button
    ''' <summary>
    ''' A FolderBrowserDialog is a component rather than a control, so it takes no place in the
    ''' form's layout. Its chosen path is meaningful in SelectedPath only after ShowDialog returns
    ''' DialogResult.OK.
    ''' </summary>
    Friend WithEvents fbImage As System.Windows.Forms.FolderBrowserDialog
    ''' <summary>
    ''' DSOptions and the four C1DataView fields below come from the C1.Data library rather than
    ''' System.Data, so code handling them works with that library's types, not DataSet or DataView.
    ''' </summary>
    Friend WithEvents DSOptions As C1.Data.C1DataSet
    Friend WithEvents dvTVA As C1.Data.C1DataView
    Friend WithEvents dvTypeRemise As C1.Data.C1DataView
    Friend WithEvents dvDevise As C1.Data.C1DataView
    Friend WithEvents dvOptPrixRevente As C1.Data.C1DataView
    Friend WithEvents chkAutoriserLesQuantitesNegativesSurSaisieDeLivraisonDeCommande As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents btAddTaux As System.Windows.Forms.Button
    ''' <summary>
    ''' ListBox.SelectedIndex is -1 when no item is selected, so code that reads the chosen entry
    ''' must check it before indexing Items.
    ''' </summary>
    Friend WithEvents lstTauxFidelFixes As System.Windows.Forms.ListBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents tbIPhoneKey As System.Windows.Forms.TextBox
    Friend WithEvents gbFidelFields As System.Windows.Forms.GroupBox
    Friend WithEvents chkFidelForceEmail As System.Windows.Forms.CheckBox
    Friend WithEvents chkFidelForceMobile As System.Windows.Forms.CheckBox
    Friend WithEvents chkFidelForceAdress As System.Windows.Forms.CheckBox
    Friend WithEvents gbWeb As System.Windows.Forms.GroupBox
    Friend WithEvents gbLicInfo As System.Windows.Forms.GroupBox
    Friend WithEvents tbFTPDirectory As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    ''' <summary>
    ''' A TextBox hides its characters only when PasswordChar or UseSystemPasswordChar is set.
    ''' </summary>
    Friend WithEvents tbFTPPass As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents tbFTPUser As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    ''' <summary>
    ''' TextBox.Text is a String, so a port typed here must be parsed before use. For example,
    ''' Integer.TryParse returns False for "21a" and leaves 0 in its output argument.
    ''' </summary>
    Friend WithEvents tbFTPPort As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents tbFTPServer As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents gbIphone As System.Windows.Forms.GroupBox
    Friend WithEvents btCheckiPhoneCode As System.Windows.Forms.Button
    Friend WithEvents btCheckFTP As System.Windows.Forms.Button
    Friend WithEvents tbWebKey As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents gbFTPSite As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Windows Forms radio buttons that share a parent container and keep AutoCheck on clear each
    ''' other when one is checked. rbFTPPerso and rbFTPSyvoza therefore act as a single choice only
    ''' while they sit in the same container.
    ''' </summary>
    Friend WithEvents rbFTPPerso As System.Windows.Forms.RadioButton
    Friend WithEvents rbFTPSyvoza As System.Windows.Forms.RadioButton
    Friend WithEvents btCheckWebCode As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    ''' <summary>
    ''' For cbCritRemise, cbCritBloqFidel and cbCritVente, SelectedIndex is -1 and SelectedItem is
    ''' Nothing when no entry is chosen, so readers must test for that case.
    ''' </summary>
    Friend WithEvents cbCritRemise As System.Windows.Forms.ComboBox
    Friend WithEvents chkPrefixNumBon As System.Windows.Forms.CheckBox
    Friend WithEvents chkTransporteur As System.Windows.Forms.CheckBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents tbMail As System.Windows.Forms.TextBox
    Friend WithEvents tbCompany As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents tbMessageSolde As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    ''' <summary>
    ''' The same shared-container rule decides whether rbTVAMultiples and rbTVAUnique exclude each
    ''' other.
    ''' </summary>
    Friend WithEvents rbTVAMultiples As System.Windows.Forms.RadioButton
    Friend WithEvents rbTVAUnique As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' tbTxTva and tbTxTvaDivers are C1NumericEdit controls, whose Value property is typed Object,
    ''' so reading a rate from them needs a conversion.
    ''' </summary>
    Friend WithEvents tbTxTva As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents tbTxTvaDivers As C1.Win.C1Input.C1NumericEdit
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents chkFreeEANCode As System.Windows.Forms.CheckBox
    Friend WithEvents chkDecimalQtt As System.Windows.Forms.CheckBox
    Friend WithEvents chkFidelSkipRemise As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chkBlockDivers As System.Windows.Forms.CheckBox
    Friend WithEvents chkValidStatOnCloture As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' ucFileSelector is named without a namespace, so it resolves through the project's root
    ''' namespace or one of the Imports at the top.
    ''' </summary>
    Friend WithEvents ucLogoFileSelector As ucFileSelector
    ''' <summary>
    ''' The logo position buttons, Left, Center, Right and None, form a four-way choice only if all
    ''' four share one parent container.
    ''' </summary>
    Friend WithEvents rbLogoPositionLeft As System.Windows.Forms.RadioButton
    Friend WithEvents rbLogoPositionCenter As System.Windows.Forms.RadioButton
    Friend WithEvents rbLogoPositionRight As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents rbLogoPositionNone As System.Windows.Forms.RadioButton
    Friend WithEvents chkAllowSoldesPrivees As System.Windows.Forms.CheckBox
    Friend WithEvents chkCodeVendeur As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' deDateCloture is a C1DateEdit whose Value is also typed Object, so it must be converted
    ''' before it is used as a Date.
    ''' </summary>
    Friend WithEvents deDateCloture As C1.Win.C1Input.C1DateEdit
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents chkAutoNumBC As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents chkImagesOnAzure As System.Windows.Forms.CheckBox
    Friend WithEvents chkCaisseShowNMoinsUn As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetroViaCentral As System.Windows.Forms.CheckBox
    Friend WithEvents chkNumClientAuto As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' tbNumClient, tbIdEANCarteCadeau and the two month fields declared further down are C1TextBox
    ''' controls. Their Text is a String even where a number is expected, so "12" must be parsed to
    ''' 12 before any arithmetic.
    ''' </summary>
    Friend WithEvents tbNumClient As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents chkDisplayWebMessages As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents chkUseEANCarteCadeau As System.Windows.Forms.CheckBox
    Friend WithEvents tbIdEANCarteCadeau As C1.Win.C1Input.C1TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents cbCritBloqFidel As System.Windows.Forms.ComboBox
    Friend WithEvents btnFidelTalon As System.Windows.Forms.Button
    Friend WithEvents chkFidelForceEmailOrMobile As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' C1.Win.C1Command is imported at the top, so this fully qualified type is the same as writing
    ''' C1DockingTabPage alone.
    ''' </summary>
    Friend WithEvents dtpFidelite As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents gbFidelUnique As System.Windows.Forms.GroupBox
    Friend WithEvents chkFidelUniqueMail As System.Windows.Forms.CheckBox
    Friend WithEvents chkFidelUniqueMobile As System.Windows.Forms.CheckBox
    Friend WithEvents pnlTotoInventaireInstantane As System.Windows.Forms.Panel
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents tbMailInventInst As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents tbMailTicketSubject As System.Windows.Forms.TextBox
    Friend WithEvents tbMailTicketMessage As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents cbCritVente As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' rbRenduBonAchatPerdu, rbRenduBonAchatAutorise and rbRenduBonAchatInterdit behave as one
    ''' three-way choice only when they share a parent container.
    ''' </summary>
    Friend WithEvents rbRenduBonAchatPerdu As System.Windows.Forms.RadioButton
    Friend WithEvents rbRenduBonAchatAutorise As System.Windows.Forms.RadioButton
    Friend WithEvents rbRenduBonAchatInterdit As System.Windows.Forms.RadioButton
    Friend WithEvents chkFidelUniqueMobileSiMailVide As System.Windows.Forms.CheckBox
    Friend WithEvents chkValiditeCarteCadeau As System.Windows.Forms.CheckBox
    Friend WithEvents tbMoisValiditeCartesCadeau As C1.Win.C1Input.C1TextBox
    Friend WithEvents tbMoisValiditeAvoirs As C1.Win.C1Input.C1TextBox
    Friend WithEvents chkValiditeAvoirs As System.Windows.Forms.CheckBox
    Friend WithEvents lblMagExclusions As System.Windows.Forms.Label
    Friend WithEvents btExcludeMagFidel As System.Windows.Forms.Button
    ''' <summary>
    ''' Like the other CheckBox fields, this one's Checked property returns True for both the
    ''' Checked and the Indeterminate states. Code that must tell these apart has to read
    ''' CheckState, which can be Indeterminate only when ThreeState is True.
    ''' </summary>
    Friend WithEvents chkGCHideMontantHTBL As System.Windows.Forms.CheckBox
#End Region

End Class
