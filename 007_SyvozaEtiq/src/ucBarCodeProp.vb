' Property panel for a barcode element on a label. The constructor fills fixed choice lists and
' binds them to combo boxes. ChangeControlData copies the barcode's current settings into those
' combos. Each change handler writes the new choice back onto the barcode and calls
' SendChangeControlDisplay. The handlers do nothing while m_initializing is set, so loading values
' into the combos does not echo back onto the barcode.
Imports System.Collections
Imports System.Globalization
Imports Syvoza.slTools
Imports Syvoza.slEtiq
Imports IDAutomation.Windows.Forms.LinearBarCode

Public Class ucBarCodeProp
    Inherits ucCtrlProp

    Private lstSymbology As New ArrayList
    Private lstBarHeight As New ArrayList
    Private lstBarWidth As New ArrayList

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal etiqCtrl As cEtiqControl, ByVal typeEtiq As typeEtiqEnum)
        MyBase.new(etiqCtrl)

        InitializeComponent()

        ' List IDs must equal the numeric symbology values, because ChangeControlData selects by
        ' CInt(SymbologyID) and the handler casts the ID back to both barCodeTypeEnum and
        ' Barcode.Symbologies.
        lstSymbology.Add(New Syvoza.slTools.ListItem(CType(etiqCtrl.WindowsControl, Barcode).symbologyNamefromID(Barcode.Symbologies.EAN13), 7))
        lstSymbology.Add(New Syvoza.slTools.ListItem(CType(etiqCtrl.WindowsControl, Barcode).symbologyNamefromID(Barcode.Symbologies.Interleaved2of5), 10))

        ' IDs are period-decimal strings in exactly the format ChangeControlData builds, so a
        ' loaded height is found by string equality; only the shown text uses a comma.
        lstBarHeight.Add(New cListItemStr("0,5 cm", "0.500"))
        lstBarHeight.Add(New cListItemStr("0,75 cm", "0.750"))
        lstBarHeight.Add(New cListItemStr("1 cm", "1.000"))
        lstBarHeight.Add(New cListItemStr("1,5 cm", "1.500"))
        lstBarHeight.Add(New cListItemStr("2 cm", "2.000"))

        lstBarWidth.Add(New cListItemStr("0.3 mm", "0.0300"))
        lstBarWidth.Add(New cListItemStr("0.6 mm", "0.0600"))

        ' Orientation IDs are degrees, while the barcode stores quarter turns; the conversion is
        ' done on load and in the orientation handler.
        lstOrientation.Add(New Syvoza.slTools.ListItem("0°", 0))
        lstOrientation.Add(New Syvoza.slTools.ListItem("90°", 90))
        lstOrientation.Add(New Syvoza.slTools.ListItem("180°", 180))
        lstOrientation.Add(New Syvoza.slTools.ListItem("270°", 270))

        cbOrientation.DisplayMember = "Value"
        cbOrientation.ValueMember = "ID"
        cbOrientation.DataSource = lstOrientation

        cbSymbology.DisplayMember = "Value"
        cbSymbology.ValueMember = "ID"
        cbSymbology.DataSource = lstSymbology

        cbBarHeight.DisplayMember = "Value"
        cbBarHeight.ValueMember = "ID"
        cbBarHeight.DataSource = lstBarHeight

        cbBarWidth.DisplayMember = "Value"
        cbBarWidth.ValueMember = "ID"
        cbBarWidth.DataSource = lstBarWidth

    End Sub

    Public Overrides Sub ChangeControlData()
        With CType(m_etiqCtrl.WindowsControl, Barcode)
            ' RotationAngle holds quarter turns, so a value of 2 becomes 180 and selects the
            ' "180°" item.
            cbOrientation.SelectedValue = .RotationAngle * 90
            chkDisplayCode.Checked = .ShowText
            ' Val reads a period decimal whatever the culture, and the fixed format rebuilds the
            ' list ID, so 0.03 gives "0.0300", the "0.3 mm" item.
            cbBarWidth.SelectedValue = Val(.XDimensionCM).ToString("0.0000", CultureInfo.InvariantCulture)
            cbBarHeight.SelectedValue = Val(.BarHeightCM).ToString("0.000", CultureInfo.InvariantCulture)
            cbSymbology.SelectedValue = CInt(.SymbologyID)

            ' Reapplies the fixed data for the loaded symbology so the encoded data matches it.
            DisplaySymbologyDefaultValue()
        End With
        MyBase.ChangeControlData()
    End Sub

    ''' <summary>
    ''' Any symbology not handled here gets "0" as its data and keeps its current check-character
    ''' setting.
    ''' </summary>
    Private Sub DisplaySymbologyDefaultValue()
        With CType(m_etiqCtrl.WindowsControl, Barcode)
            Select Case .SymbologyID
                Case Barcode.Symbologies.EAN13
                    .DataToEncode = "555555500001"
                    .CheckCharacter = True
                Case Barcode.Symbologies.Interleaved2of5
                    .DataToEncode = "123456"
                    .CheckCharacter = False
                Case Else
                    .DataToEncode = "0"
            End Select
        End With
    End Sub

    Private Sub cbSymbology_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSymbology.SelectedIndexChanged
        If Not m_initializing Then
            ' The same list ID goes into the label model and onto the barcode, keeping both on one
            ' symbology.
            CType(m_etiqCtrl, cEtiqBarCode).CodeType = CType(cbSymbology.SelectedValue, barCodeTypeEnum)
            CType(m_etiqCtrl.WindowsControl, Barcode).SymbologyID = CType(cbSymbology.SelectedValue, Barcode.Symbologies)

            ' The data is reset after the symbology changes and before the display is refreshed.
            DisplaySymbologyDefaultValue()
            SendChangeControlDisplay()
        End If
    End Sub
    Private Sub chkDisplayCode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDisplayCode.CheckedChanged
        If Not m_initializing Then
            CType(m_etiqCtrl.WindowsControl, Barcode).ShowText = chkDisplayCode.Checked
            SendChangeControlDisplay()
        End If
    End Sub

    Private Sub cbBarHeight_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbBarHeight.SelectedIndexChanged
        If Not m_initializing Then
            ' The selected string ID, such as "1.500", is converted implicitly on assignment.
            CType(m_etiqCtrl.WindowsControl, Barcode).BarHeightCM = cbBarHeight.SelectedValue
            SendChangeControlDisplay()
        End If
    End Sub

    Private Sub cbBarWidth_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbBarWidth.SelectedIndexChanged
        If Not m_initializing Then
            CType(m_etiqCtrl.WindowsControl, Barcode).XDimensionCM() = cbBarWidth.SelectedValue
            SendChangeControlDisplay()
        End If
    End Sub

    Private Sub cbOrientation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbOrientation.SelectedIndexChanged
        If Not m_initializing Then
            ' Integer division turns degrees back into quarter turns, so 270 gives 3.
            CType(m_etiqCtrl.WindowsControl, Barcode).RotationAngle = CInt(cbOrientation.SelectedValue) \ 90
            SendChangeControlDisplay()
        End If
    End Sub
End Class
