' Fills a database-bound label control with text for one product row, choosing the source column
' and the formatting from its ProductLabelTypeEnum id. The id and a maximum length come either
' from the constructor, which looks the size up in cProductDBLabelControlMgr, or from the
' '^'-separated option string given to SetOptions. RefreshData turns the row into text, cuts it to
' that maximum and writes it to the hosted control. GetDisplayText and LoadWindowsControl show the
' manager's label name instead of row data.
Imports Syvoza.slCommun
Imports Syvoza.slCommun.Utils
Imports Syvoza.slTools.cTools

Public Class cProductDBLabel
    Inherits cBaseDBLabel
    ''' <summary>
    ''' Selects the branch in RefreshData; in the Case Else branch its numeric value is also used as
    ''' the row column index.
    ''' </summary>
    Private dbId As ProductLabelTypeEnum
    Private dbLabelControlMgr As New cProductDBLabelControlMgr

#Region "Propriétés"
    Public Overrides ReadOnly Property IntDBId() As Integer
        Get
            Return dbId
        End Get
    End Property

#End Region


#Region "Constructeurs"
    Sub New(ByVal id As ProductLabelTypeEnum)
        MyBase.New()
        etiqCtrlType = ctrlTypeEnum.dbLabel
        dbId = id
        m_maxSize = dbLabelControlMgr.GetSize(id)
        Me.MaxSize = m_maxSize
        etiqCtrlType = ctrlTypeEnum.dbLabel
    End Sub
    ''' <summary>
    ''' Leaves dbId at its default and the maximum size unassigned; SetOptions sets both.
    ''' </summary>
    Sub New()
        MyBase.New()
        etiqCtrlType = ctrlTypeEnum.dbLabel
    End Sub


#End Region

#Region "Methodes Publics"
    Public Sub RefreshData(ByVal row As C1.Data.C1DataRow, ByVal codeType As codeTypeEnum, ByVal code As String)
        Dim txt As String = Nothing
        Select Case dbId
            Case ProductLabelTypeEnum.crit
                txt = GetModCrit(row(6))
            Case ProductLabelTypeEnum.datePrint
                ' Removing index 2 of the four-character month-year string keeps the two month
                ' digits and the last year digit, giving three characters.
                txt = String.Format("{0:MMyy}", Now()).Remove(2, 1)
            Case ProductLabelTypeEnum.paCode
                txt = Utils.EncodeValue(row(15), codeType, code)
            Case ProductLabelTypeEnum.pvMinCode
                txt = Utils.EncodeValue(CDbl(row(15)) * slCommun.defs.gGlobalOptions.TauxMarqueMin, codeType, code)
            Case ProductLabelTypeEnum.txMarqueCode2
                txt = Utils.EncodeValue(CDbl(row(16)) / CDbl(row(15)), codeTypeEnum.txMarque, "")
            ' Ids 20 to 24 become levels 1 to 5 for ComputePR; for example, id 22 gives 22 - 20 +
            ' 1 = 3.
            Case 20 To 24
                txt = String.Format("{0:C}", slCommun.defs.gPrixReventeMgr.ComputePR(row(4), CDbl(row(15)), CDbl(row(16)), dbId - 20 + 1))
            Case ProductLabelTypeEnum.pvUnit
                Dim qte As Double = row(29)
                ' A zero quantity in column 29 would divide by zero, so a dash is shown instead.
                If qte = 0 Then
                    txt = "-"
                Else
                    txt = String.Format("{0:C}", CDbl(row(16)) / qte)
                End If
            Case ProductLabelTypeEnum.unite
                If IsDBNull(row(28)) Then
                    txt = "-"
                Else
                    txt = System.Enum.GetName(GetType(slCommun.defs.UniteModel), CInt(row(28)))
                End If
            Case ProductLabelTypeEnum.pourcentRemise
                If CDbl(row(16)) = 0 Then
                    txt = "-"
                Else
                    txt = String.Format("{0:p}", CDbl(row(17)) / CDbl(row(16)))
                End If

            Case ProductLabelTypeEnum.couleur2
                Dim couleur As String = CStr(row(10))
                ' Only values containing the separator are cut down by the helpers; other values
                ' appear whole.
                If couleur.Contains(" - ") Then
                    txt = SubstringBefore(SubstringAfterFirst(couleur, " - "), " - ")
                Else
                    txt = couleur
                End If
            Case Else
                ' Parameter types other than Double and String leave txt Nothing, which becomes an
                ' empty string below.
                Select Case dbLabelControlMgr.GetParamType(dbId)
                    Case TypeCode.Double
                        txt = String.Format("{0:C}", CDbl(row(dbId)))
                    Case TypeCode.String
                        txt = row(dbId).ToString
                End Select
        End Select
        If txt Is Nothing Then txt = ""
        ' A maximum of zero or less means no limit; with a maximum of 5, "ABCDEFG" becomes
        ' "ABCDE".
        If m_maxSize > 0 AndAlso txt.Length > m_maxSize Then
            txt = txt.Substring(0, m_maxSize)
        End If


        windowsControl.Text = txt
    End Sub
    Public Overrides Function GetDisplayText() As String
        Return GetDisplayText(dbLabelControlMgr.GetLabel(dbId))
    End Function

    Public Function GetFullText() As String
        Return "[" & dbLabelControlMgr.GetLabel(dbId) & "]"
    End Function
    Public Overrides Sub LoadWindowsControl(ByVal value As System.Windows.Forms.Control)
        MyBase.LoadWindowsControl(value)
        ' The control must be a Label or the cast throws.
        CType(value, Windows.Forms.Label).Text = GetDisplayText()
    End Sub
    Public Overrides Sub SetOptions(ByVal dataStr As String)
        MyBase.SetOptions(dataStr)
        ' The base class parses the same string first; fields 7 and 8 hold the id and the maximum
        ' length.
        Dim aTemp As String() = Split(dataStr, "^")
        dbId = aTemp(7)
        m_maxSize = CInt(aTemp(8))
        Me.MaxSize = m_maxSize
    End Sub


#End Region
End Class
