Imports System.Text
Imports Syvoza.slConnect
Imports Syvoza.slTools

''' <summary>The offline sale backup: a stored-procedure call saved as one line and replayed.</summary>
Public Class ProcExecTests

    <Fact>
    Public Sub SavedCallLineRestoresTheParametersInOrder()
        Dim line As String
        Using p As New cProcExec("AddVente")
            p.AddParam("idVendeur", 12)
            ' The value contains a line break, so the writer must escape it for the call to stay
            ' on one line, as the DoesNotContain check requires.
            p.AddParam("libelle", "Pull" & vbNewLine & "laine")
            p.AddParam("montant", 19.9D)
            ' DBNull is written and must read back as Nothing.
            p.AddParam("remise", DBNull.Value)
            p.AddParam("dateVente", New Date(2024, 3, 1, 10, 30, 0))
            Using ms As New MemoryStream, sw As New StreamWriter(ms)
                p.WriteProcValues(sw)
                sw.Flush()
                ' The trailing CR/LF that ends the saved line is removed; the rest must hold no
                ' newline at all.
                line = Encoding.UTF8.GetString(ms.ToArray).TrimEnd(ControlChars.Cr, ControlChars.Lf)
            End Using
        End Using
        Assert.DoesNotContain(vbNewLine, line)

        ' The reading object declares the same procedure and the same parameters in the same
        ' order, with placeholder values; ReadProcValues overwrites them from the line.
        Using p As New cProcExec("AddVente")
            p.AddParam("idVendeur", 0)
            p.AddParam("libelle", "")
            p.AddParam("montant", 0D)
            p.AddParam("remise", 0D)
            p.AddParam("dateVente", Date.MinValue)
            Assert.True(p.ReadProcValues(line))
            Assert.Equal(12, p.IntParamValue("idVendeur"))
            Assert.Equal("Pull" & vbNewLine & "laine", p.StrParamValue("libelle"))
            ' The decimal 19.9 and the date, down to the second, come back exactly.
            Assert.Equal(19.9D, p.DecParamValue("montant"))
            Assert.Null(p.StrParamValue("remise"))
            Assert.Equal(New Date(2024, 3, 1, 10, 30, 0), p.DateParamValue("dateVente"))
        End Using
    End Sub

    <Fact>
    Public Sub SavedCallLineOfAnotherProcedureOrParameterCountIsRejected()
        Dim line As String
        Using p As New cProcExec("AddReglement")
            p.AddParam("montant", 5)
            Using ms As New MemoryStream, sw As New StreamWriter(ms)
                p.WriteProcValues(sw)
                sw.Flush()
                line = Encoding.UTF8.GetString(ms.ToArray).TrimEnd(ControlChars.Cr, ControlChars.Lf)
            End Using
        End Using
        ' A different procedure name with the same parameter count is rejected by its name.
        Using p As New cProcExec("AddVente")
            p.AddParam("montant", 0)
            Assert.Throws(Of cTools.SyvozaException)(Function() p.ReadProcValues(line))
        End Using
        ' The same procedure name with two parameters against one saved value is rejected by its
        ' count; both cases throw SyvozaException rather than returning False.
        Using p As New cProcExec("AddReglement")
            p.AddParam("montant", 0)
            p.AddParam("idVente", 0)
            Assert.Throws(Of cTools.SyvozaException)(Function() p.ReadProcValues(line))
        End Using
    End Sub

End Class
