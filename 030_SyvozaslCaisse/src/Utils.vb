Imports System.IO

''' <summary>
''' Till helpers: the register of a day, the local VAT substitutions, the full recap.
''' </summary>
Public Module Utils

    ''' <summary>Local VAT file: lines "rate;local rate" that replace a VAT rate on this workstation.</summary>
    Private localTVA As Dictionary(Of Double, Double)

    Public ReadOnly Property LocalTVAFile As String
        Get
            Return Path.Combine(LocalDataPath, "TVALocale.txt")
        End Get
    End Property

    ''' <summary>
    ''' The register of this shop for a day (Date.MinValue: today): its id when it is open, 0 when
    ''' the day has none yet, -2 when it is closed, -1 when the till works offline.
    ''' </summary>
    Public Function GetIdCaisse(ByVal dateCaisse As Date) As Integer
        If Not slConnect.defs.gTxMgr.isConnected Then Return -1
        If dateCaisse = Date.MinValue Then dateCaisse = Now.Date
        Using dc As New dcCaisseDataContext(slConnect.defs.gDBConfigMgr.cxString)
            Dim c As Caisse = dc.Caisses.Where(Function(x) x.idMag = slBase.defs.MyPoste.IdMag AndAlso x.date = dateCaisse.Date).OrderBy(Function(x) x.id).FirstOrDefault
            If c Is Nothing Then Return 0
            If c.closed Then Return -2
            Return c.id
        End Using
    End Function

    ''' <summary>Reads the local VAT file (when there is one).</summary>
    Public Sub InitLocalTVA()
        localTVA = Nothing
        If Not File.Exists(LocalTVAFile) Then Exit Sub
        localTVA = New Dictionary(Of Double, Double)
        For Each line As String In File.ReadAllLines(LocalTVAFile)
            Dim parts() As String = line.Split(";"c)
            Dim rate, localRate As Double
            If parts.Length = 2 AndAlso Double.TryParse(parts(0), rate) AndAlso Double.TryParse(parts(1), localRate) Then
                localTVA(rate) = localRate
            End If
        Next
    End Sub

    ''' <summary>
    ''' The rate that applies on this workstation for a VAT rate: the local one when the local file
    ''' maps it, else the rate itself. Without a local file, -1 gives -1.
    ''' </summary>
    Public Function GetTVALocale(ByVal tva As Double) As Double
        If localTVA Is Nothing Then Return tva
        If tva = -1 Then Return 0
        Dim localRate As Double
        If localTVA.TryGetValue(tva, localRate) Then Return localRate
        Return tva
    End Function

End Module
