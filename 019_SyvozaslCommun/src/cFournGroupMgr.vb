''' <summary>
''' Maps supplier names of type 1 to their group, loaded on first lookup or by ResetData. The empty
''' name and DIVERS map to themselves, and an unknown name throws KeyNotFoundException.
''' </summary>
Public Class cFournGroupMgr

    Private data As Dictionary(Of String, String)

#Region "Public Function"

    Public Sub ResetData()
        Using Db As New dcCommunDataContext(gDBConfigMgr.cxString)
            data = (From f In Db.FournMag
                   Where f.type = 1
                   Select raison_sociale = f.raison_sociale, groupe = f.groupe).ToDictionary(Function(x) x.raison_sociale, Function(y) y.groupe)
            data("") = ""

            data("DIVERS") = "DIVERS"
        End Using
    End Sub

    Public Function GetGroupe(fournName As String) As String
        If data Is Nothing Then ResetData()

        Return data(fournName)
    End Function

#End Region

End Class
