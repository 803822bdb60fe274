''' <summary>
''' Database label for parcel rows. The id, set at construction or read by SetOptions, picks the
''' column, the size and the placeholder name from a cColisDBLabelControlMgr. RefreshData writes the
''' formatted row value into the Label, while LoadWindowsControl shows the bracketed placeholder
''' instead.
''' </summary>
Public Class cColisDBLabel
    Inherits cBaseDBLabel
    Private dbId As ColisLabelTypeEnum
    Private dbLabelControlMgr As cColisDBLabelControlMgr = New cColisDBLabelControlMgr

    Public Overrides ReadOnly Property IntDBId() As Integer
        Get
            Return CInt(dbId)
        End Get
    End Property

    Public Sub New(ByVal id As ColisLabelTypeEnum)
        MyBase.New()
        etiqCtrlType = ctrlTypeEnum.dbLabel
        Me.dbId = id
        ' The manager's field length sets both the committed and the editable size, so GetOptions
        ' saves it even before any edit.
        m_maxSize = dbLabelControlMgr.GetSize(id)
        MyBase.MaxSize = m_maxSize
        Me.etiqCtrlType = ctrlTypeEnum.dbLabel
    End Sub

    Public Sub New()
        MyBase.New()
        etiqCtrlType = ctrlTypeEnum.dbLabel
    End Sub

    Public Overloads Sub RefreshData(ByVal row As C1.Data.C1DataRow, ByVal code As String)

        Dim retValue As String = Nothing
        Select Case dbId
            Case ColisLabelTypeEnum.prCode
                Dim c As Double
                ' Column 5 is divided by the parsed code and shown as currency: code "4" with 10
                ' in the row gives 2.5 in currency format. A code that is not a number, or is
                ' zero, shows "0".
                If Double.TryParse(code, c) AndAlso c <> 0 Then
                    retValue = (CDbl(row.Item(5)) / c).ToString("C")
                Else
                    retValue = "0"
                End If
            Case Else
                ' Other ids read the column whose index equals the enum value, formatted by the
                ' manager's type for that id.
                Dim paramTypeCode As TypeCode = dbLabelControlMgr.GetParamType(dbId)
                Select Case paramTypeCode
                    Case TypeCode.Double
                        retValue = String.Format("{0:C}", CDbl(row.Item(CInt(dbId))))
                    Case TypeCode.String
                        retValue = row.Item(CInt(dbId)).ToString
                End Select
        End Select
        ' A size of zero or less turns off truncation. The cut applies to the formatted text,
        ' currency symbol included.
        If m_maxSize > 0 AndAlso retValue.Length > m_maxSize Then retValue = retValue.Substring(0, m_maxSize)
        WindowsControl.Text = retValue
    End Sub

    Public Overrides Function GetDisplayText() As String
        Return GetDisplayText(dbLabelControlMgr.GetLabel(dbId))
    End Function

    Public Function GetFullText() As String
        Return "[" & dbLabelControlMgr.GetLabel(dbId) & "]"
    End Function

    Public Overrides Sub LoadWindowsControl(ByVal value As Control)
        MyBase.LoadWindowsControl(value)
        CType(value, Label).Text = Me.GetDisplayText
    End Sub

    Public Overrides Sub SetOptions(ByVal dataStr As String)
        MyBase.SetOptions(dataStr)
        Dim tabData() As String = dataStr.Split("^"c)
        ' Fields 0 to 6 are the base label's options; 7 and 8 are the id and the size written by
        ' cBaseDBLabel.GetOptions.
        dbId = CType(CInt(tabData(7)), ColisLabelTypeEnum)
        m_maxSize = CInt(tabData(8))
        MyBase.MaxSize = m_maxSize
    End Sub

End Class
