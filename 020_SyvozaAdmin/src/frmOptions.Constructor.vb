' Holds the options dialog's state (two option managers, a tooltip table, checkbox and textbox
' arrays, a message list and a data context) and a constructor that builds the designer controls.
Imports Syvoza.slBase.defs
Imports Syvoza.slBase
Imports Syvoza.slSQL
Imports Syvoza.slConnect
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports C1.Win.C1Sizer
Imports C1.Win.C1Input
Imports C1.Win.C1Ribbon
Imports Syvoza.slConnect.cPassport
Imports Syvoza.slCommun
Imports Syvoza.slBaseGrid


Imports Syvoza.slFidele
Imports Syvoza.slSQL.sldcrules

Partial Public Class frmOptions
	Inherits Syvoza.slBase.frmBaseDlg

	Private caisseOpt As New cCaisseAdminOptMgr
	Private posteOpt As New cDetailAdminOptMgr
	Private ttips As New Hashtable

	''' <summary>
	''' The bound 5 gives six slots, indices 0 to 5, each Nothing until assigned; the text box array
	''' below has the same size.
	''' </summary>
	Private PRCheckTable() As CheckBox = New CheckBox(5) {}
	Private PRTextTable() As TextBox = New TextBox(5) {}

	Private reservedMessages As New List(Of String)

	''' <summary>
	''' The context is created with each form instance, using the global configuration's connection
	''' string as it stands then.
	''' </summary>
	Private db As New dcAdminDataContext(Syvoza.slConnect.defs.gDBConfigMgr.cxString)

	Private FidelExcludedMagIds As String = ""

	Public Sub New()
		InitializeComponent()
	End Sub

End Class
