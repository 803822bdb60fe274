' Shows one article field on a label design, chosen by an ArtSpeLabelTypeEnum value. For each id,
' cArtSpeDBLabelControlMgr supplies the maximum size, the value type and the caption. An instance
' is built either from an id or empty and then filled by SetOptions from a stored options string.
' At design time it shows the caption, and RefreshData writes a formatted, truncated row value
' into the control.
Imports C1.Data
Imports System.Drawing.Printing
Imports Syvoza.slTools.cTools
Imports Syvoza.slConnect.Let_Utils
Imports Syvoza.slBase

Partial Public Class cArtSpeDBLabel
    Inherits cBaseDBLabel

    Private dbId As ArtSpeLabelTypeEnum
    Private dbLabelControlMgr As New cArtSpeDBLabelControlMgr

    Public Overrides ReadOnly Property IntDBId() As Integer
        Get
            Return dbId
        End Get
    End Property

    ''' <summary>
    ''' Constructs a specific DBLabel
    ''' </summary>
    Public Sub New(ByVal id As ArtSpeLabelTypeEnum)
        MyBase.New()
        etiqCtrlType = ctrlTypeEnum.dbLabel
        dbId = id
        ' The size is kept locally for truncation and copied to the base MaxSize.
        m_maxSize = dbLabelControlMgr.GetSize(id)
        MaxSize = m_maxSize
        etiqCtrlType = ctrlTypeEnum.dbLabel
    End Sub

    Public Sub New()
        MyBase.New()
        etiqCtrlType = ctrlTypeEnum.dbLabel
    End Sub

    ''' <summary>
    ''' Refresh data and apply display format
    ''' </summary>
    Public Sub RefreshData(ByVal row As C1DataRow)
        Dim strVal As String = Nothing

        Select Case dbLabelControlMgr.GetParamType(dbId)
            Case TypeCode.String
                ' The enum value itself is used as the row index.
                strVal = row(dbId).ToString
            Case TypeCode.Double
                ' The C format uses the current culture's currency symbol and decimals.
                strVal = String.Format("{0:C}", CDbl(row(dbId)))
        End Select

        'Check max length
        If m_maxSize > 0 Then
            ' With a maximum of 5, the value "Bonjour" becomes "Bonjo"; a maximum of 0 disables
            ' truncation.
            If strVal.Length > m_maxSize Then
                strVal = strVal.Substring(0, m_maxSize)
            End If
        End If

        WindowsControl.Text = strVal
    End Sub

    ''' <summary>
    ''' Returns the displayed text of the DBLabel
    ''' </summary>
    Public Overrides Function GetDisplayText() As String
        Return GetDisplayText(dbLabelControlMgr.GetLabel(dbId))
    End Function

    Public Function GetFullText() As String
        Return "[" & dbLabelControlMgr.GetLabel(dbId) & "]"
    End Function

    Public Overrides Sub LoadWindowsControl(ByVal value As System.Windows.Forms.Control)
        MyBase.LoadWindowsControl(value)

        'Set the display text
        Dim label As Windows.Forms.Label = value
        label.Text = GetDisplayText()
    End Sub

    ''' <summary>
    ''' Sets the dbtype according to options when coming from DB
    ''' </summary>
    Public Overrides Sub SetOptions(ByVal dataStr As String)
        MyBase.SetOptions(dataStr)

        ' Fields 7 and 8 follow those read by the base SetOptions.
        Dim values() As String = dataStr.Split("^"c)

        'Set id and size
        dbId = CType(values(7), ArtSpeLabelTypeEnum)
        m_maxSize = CInt(values(8))
        MaxSize = m_maxSize
    End Sub

End Class
