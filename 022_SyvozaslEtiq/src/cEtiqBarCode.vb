''' <summary>
''' Bar code element of a label design, wrapping an IDAutomation LinearBarCode control. Settings
''' live in the m_ fields. LoadWindowsControl pushes them onto the control with fixed sample data,
''' and PreserveWindowsControl reads the edited state back. GetOptions and SetOptions turn the
''' fields into a five-part caret string and back. The symbology also has an editable copy,
''' tmp_codeType, which is committed only on preserve, while RefreshData fills in real data by
''' picking the row column from the label usage and the symbology.
''' </summary>
Public Class cEtiqBarCode
    Inherits cEtiqControl

    ''' <summary>
    ''' Committed symbology, used by RefreshData and GetOptions. tmp_codeType holds the one applied
    ''' to the control and changed through CodeType.
    ''' </summary>
    Private m_codeType As barCodeTypeEnum
    ''' <summary>
    ''' Kept as strings because they go straight to the control's BarHeightCM and XDimensionCM and
    ''' are saved as they are.
    ''' </summary>
    Private m_barHeightCM As String = "1.0"
    Private m_XDimensionCM As String = "0.03"
    Private m_displayCode As Boolean = True
    ''' <summary>
    ''' Rotation in degrees. The control takes a count of quarter turns, so 180 becomes 2 on load
    ''' and 2 becomes 180 on preserve.
    ''' </summary>
    Protected m_angle As Integer = 0

    Public Property CodeType() As barCodeTypeEnum
        Get
            Return tmp_codeType
        End Get

        Set(ByVal Value As barCodeTypeEnum)
            tmp_codeType = Value
        End Set
    End Property
    Private tmp_codeType As barCodeTypeEnum

    <CLSCompliant(False)> _
    Public Shadows ReadOnly Property WindowsControl() As IDAutomation.Windows.Forms.LinearBarCode.Barcode
        Get
            Return CType(m_windowsCtrl, IDAutomation.Windows.Forms.LinearBarCode.Barcode)
        End Get
    End Property

    Public Sub New(Optional ByVal createDefault As Boolean = False)
        MyBase.New()
        ' Without createDefault, the symbology stays at the enum's zero value until SetOptions
        ' fills it.
        If createDefault Then
            m_codeType = barCodeTypeEnum.I_2_5
            tmp_codeType = m_codeType
        End If
        etiqCtrlType = ctrlTypeEnum.barCode
    End Sub

    Public Sub RefreshData(ByVal row As C1.Data.C1DataRow, ByVal utilisation As typeEtiqEnum)
        Select Case utilisation
            Case typeEtiqEnum.product
                Select Case m_codeType
                    Case barCodeTypeEnum.EAN13
                        WindowsControl.DataToEncode = CType(row.Item(5), String)
                    Case barCodeTypeEnum.I_2_5
                        ' Codes are left-padded with zeros to six characters, so "42" becomes
                        ' "000042"; longer values pass unchanged.
                        WindowsControl.DataToEncode = CType(row.Item(4), String).PadLeft(6).Replace(" "c, "0"c)
                End Select
            Case typeEtiqEnum.fidel
                WindowsControl.DataToEncode = CType(row.Item(0), String).PadLeft(6).Replace(" "c, "0"c)
            Case typeEtiqEnum.artspe
                WindowsControl.DataToEncode = CType(row.Item(0), String).PadLeft(6).Replace(" "c, "0"c)
            Case typeEtiqEnum.colis
                Select Case m_codeType
                    Case barCodeTypeEnum.EAN13
                        ' A null EAN falls back to thirteen zeros, so the control still gets data
                        ' to encode.
                        If row.Item(4) IsNot DBNull.Value Then
                            WindowsControl.DataToEncode = CType(row.Item(4), String)
                        Else
                            WindowsControl.DataToEncode = "0000000000000"
                        End If
                    Case barCodeTypeEnum.I_2_5
                        WindowsControl.DataToEncode = CType(row.Item(0), String).PadLeft(6).Replace(" "c, "0"c)
                End Select
        End Select
    End Sub

    Public Overrides Sub LoadWindowsControl(ByVal value As Control)
        MyBase.LoadWindowsControl(value)
        Dim bc As IDAutomation.Windows.Forms.LinearBarCode.Barcode = CType(value, IDAutomation.Windows.Forms.LinearBarCode.Barcode)
        bc.SymbologyID = tmp_codeType
        bc.RotationAngle = CType(CInt(m_angle / 90), IDAutomation.Windows.Forms.LinearBarCode.Barcode.RotationAngles)
        bc.BarHeightCM = m_barHeightCM
        bc.XDimensionCM = m_XDimensionCM
        bc.ShowText = m_displayCode
        ' Sample data for the design view. Only EAN13 turns the check character on, and other
        ' symbologies keep whatever the control had.
        Select Case tmp_codeType
            Case barCodeTypeEnum.EAN13
                bc.CheckCharacter = True
                bc.DataToEncode = "555555500001"
            Case barCodeTypeEnum.I_2_5
                bc.CheckCharacter = False
                bc.DataToEncode = "123456"
            Case Else
                bc.DataToEncode = "0"
        End Select
    End Sub

    Public Overrides Sub PreserveWindowsControl()
        MyBase.PreserveWindowsControl()
        m_codeType = tmp_codeType
        m_angle = CType(WindowsControl.RotationAngle, Integer) * 90
        m_barHeightCM = WindowsControl.BarHeightCM
        m_XDimensionCM = WindowsControl.XDimensionCM
        m_displayCode = WindowsControl.ShowText
    End Sub

    Public Overrides Function GetOptions() As String
        ' The order must match SetOptions: type as an integer, height, X dimension, the text flag
        ' as True/False text, then the angle.
        Return String.Format("{0:d}^{1}^{2}^{3}^{4}", m_codeType, m_barHeightCM, m_XDimensionCM, m_displayCode, m_angle)
    End Function

    Public Overrides Sub SetOptions(ByVal dataStr As String)
        Dim tabData() As String = dataStr.Split("^"c)
        m_codeType = CType(CInt(tabData(0)), barCodeTypeEnum)
        tmp_codeType = m_codeType
        m_barHeightCM = CStr(tabData(1))
        m_XDimensionCM = CStr(tabData(2))
        m_displayCode = CBool(tabData(3))
        m_angle = CInt(tabData(4))
    End Sub

End Class
