''' <summary>
''' Database label for FidelLabelTypeEnum rows. The id picks the column, the size and the
''' placeholder from a cFidelDBLabelControlMgr. RefreshData builds the row text, with its own
''' handling for intitule, nomComplet and txFixe, while LoadWindowsControl shows the bracketed
''' placeholder.
''' </summary>
Public Class cFidelDBLabel
    Inherits cBaseDBLabel
    Private dbId As FidelLabelTypeEnum
    Private dbLabelControlMgr As cFidelDBLabelControlMgr = New cFidelDBLabelControlMgr

    Public Overrides ReadOnly Property IntDBId() As Integer
        Get
            Return CInt(dbId)
        End Get
    End Property

    Public Sub New(ByVal id As FidelLabelTypeEnum)
        MyBase.New()
        etiqCtrlType = ctrlTypeEnum.dbLabel
        Me.dbId = id
        ' The manager's length sets both sizes, so a new label starts committed at its field
        ' width.
        m_maxSize = dbLabelControlMgr.GetSize(id)
        MyBase.MaxSize = m_maxSize
        Me.etiqCtrlType = ctrlTypeEnum.dbLabel
    End Sub

    Public Sub New()
        MyBase.New()
        etiqCtrlType = ctrlTypeEnum.dbLabel
    End Sub

    Public Overloads Sub RefreshData(ByVal row As C1.Data.C1DataRow)
        Dim retValue As String = Nothing
        Select Case dbId
            Case FidelLabelTypeEnum.intitule
                retValue = slCommun.Utils.GetIntitule(CInt(row.Item(3)))

            Case FidelLabelTypeEnum.nomComplet
                ' Joins the GetIntitule text for column 3 with trimmed columns 5 and 4, each
                ' separated by one space.
                retValue = slCommun.Utils.GetIntitule(CInt(row.Item(3))) & " " & row.Item(5).ToString.Trim & " " & row.Item(4).ToString.Trim
            Case FidelLabelTypeEnum.txFixe
                If row.Item(15) Is DBNull.Value Then
                    retValue = ""
                Else
                    Dim iT As Double = CDbl(row.Item(15))
                    ' Format "p" multiplies by 100, so a stored 0.05 shows as five percent. A null
                    ' column shows empty text.
                    retValue = iT.ToString("p")
                End If
            Case Else
                Dim paramTypeCode As TypeCode = dbLabelControlMgr.GetParamType(dbId)
                Select Case paramTypeCode
                    Case TypeCode.String
                        ' Other ids read the column at the enum's own index.
                        retValue = row.Item(CInt(dbId)).ToString
                        If retValue Is Nothing Then
                            retValue = ""
                        End If
                End Select
        End Select
        ' For nom, text containing "~" is reduced by SubstringAfter to what follows the marker.
        If dbId = FidelLabelTypeEnum.nom AndAlso retValue.IndexOf("~") >= 0 Then
            retValue = slTools.cTools.SubstringAfter(retValue, "~")
        End If
        ' A size of zero or less leaves the text uncut.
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
        ' Positions 7 and 8 follow the seven label options written by cEtiqLabel.GetOptions.
        dbId = CType(CInt(tabData(7)), FidelLabelTypeEnum)
        m_maxSize = CInt(tabData(8))
        MyBase.MaxSize = m_maxSize
    End Sub

End Class
