' Accumulates amounts per VAT rate in a keyed list whose values start at zero. The constructor
' loads rates from the TVA table as fractions, so a stored 20 becomes 0.2. It skips loading on a
' till that isn't connected, and InitTableTVA_HC must then supply the rates. Amounts are added by
' rate or by 1-based position, then totalled or read back. InitTVATable sets every amount back to
' zero for reuse.
Imports System.Data.Linq.SqlClient

Public Class cTVA

    Private tableTVA As New cKeyedList

    Public Sub New()
        ' Loads when there is no station, when the station isn't a till, or when the connection is
        ' up.
        If MyPoste Is Nothing OrElse Not MyPoste.IsCaisse OrElse gTxMgr.isConnected Then
            Using Db As New dcCommunDataContext(gDBConfigMgr.cxString)
                For Each item In Db.TVA
                    tableTVA.Add(Convert.ToDouble(item.tva.Value) / 100, 0)
                Next
            End Using
        End If
    End Sub

    Public Sub InitTableTVA_HC(tvaLst As C1.Data.C1DataView)
        For idx = 0 To tvaLst.Count - 1
            tableTVA.Add(tvaLst(idx)("tva"), 0)
        Next
    End Sub


    Public Function GetBaseTVA() As Double
        Return tableTVA.KeyAt(0)
    End Function

    Public Function GetTVADivers() As Double
        Dim res = gGlobalOptions.TVADivers
        ' -1 in the option means no specific miscellaneous rate, so the base rate is used instead.
        If res = -1 Then
            Return GetBaseTVA()
        Else
            Return res
        End If
    End Function

    Public Sub AddAmount(tx As Double, amountTVA As Double)
        tableTVA(tx) += amountTVA
    End Sub

    ''' <summary>
    ''' pos is 1-based, so position 1 adds to the first rate's amount.
    ''' </summary>
    Public Sub AddAmountFromPos(pos As Integer, amountTVA As Double)
        tableTVA(pos - 1) += amountTVA
    End Sub

    Public Function GetAmounts() As ICollection
        Return tableTVA.Values
    End Function

    Public Function HasMultipleTVA() As Boolean
        Dim idx As Integer = 0
        ' Every non-zero amount is counted, so amounts 5, 0, 3 give 2 and return
        ' True.
        For Each value In tableTVA.Values
            If value <> 0 Then idx += 1
        Next

        Return idx > 1
    End Function

    Public Function GetTotal() As Double
        Dim res As Double = 0
        For Each v In tableTVA.Values
            res += v
        Next
        Return CV.CMoney(res)
    End Function

    Public Function GetTaux(pos As Integer) As Decimal
        ' Same 1-based position as AddAmountFromPos, so GetTaux(1) is the first rate.
        Return tableTVA.KeyAt(pos - 1)
    End Function

    Public Function GetValue(pos As Integer) As Double
        Return CV.CMoneyPrecis(tableTVA(pos - 1))
    End Function

    Public Sub SetValue(tx As Double, value As Double)
        tableTVA(tx) = value
    End Sub

    Public Sub InitTVATable()
        For Each key In tableTVA.Keys
            tableTVA(key) = 0
        Next
    End Sub

End Class
