''' <summary>IP address and port of a card terminal reached over the network.</summary>
Public Class ucIPTPEOptions
    Inherits UserControl

    Private lblIP As New Label With {.Text = "Adresse IP :", .Location = New Point(3, 6), .Size = New Size(80, 20)}
    Private tbIP As New TextBox With {.Name = "tbIP", .Location = New Point(86, 3), .Size = New Size(120, 20)}
    Private lblPort As New Label With {.Text = "Port :", .Location = New Point(3, 32), .Size = New Size(80, 20)}
    Private tbPort As New TextBox With {.Name = "tbPort", .Location = New Point(86, 29), .Size = New Size(60, 20)}

    Public Sub New()
        Controls.AddRange(New Control() {lblIP, tbIP, lblPort, tbPort})
        Size = New Size(220, 56)
    End Sub

    Public Property IPAddress As String
        Get
            ' Trimmed, so an address of spaces only counts as empty in IsValid.
            Return tbIP.Text.Trim
        End Get
        Set(value As String)
            tbIP.Text = If(value, "")
        End Set
    End Property

    Public Property Port As Integer
        Get
            Dim p As Integer
            ' TryParse leaves p at 0 for empty or non-numeric text, such as "12a". That reads as
            ' 0, which IsValid rejects.
            Integer.TryParse(tbPort.Text, p)
            Return p
        End Get
        Set(value As Integer)
            ' 0 stands for no port and shows as an empty box, so reading it back gives 0 again.
            tbPort.Text = If(value = 0, "", value.ToString)
        End Set
    End Property

    ''' <summary>An empty address, or a valid address with a port from 1 to 65535.</summary>
    Public Function IsValid() As Boolean
        ' No address means no network terminal, so the port is not checked.
        If IPAddress.Length = 0 Then Return True
        Dim a As Net.IPAddress = Nothing
        ' Both IPv4 and IPv6 forms pass. A bad address stops before the port check.
        If Not Net.IPAddress.TryParse(IPAddress, a) Then
            SyvozaMessage.Show("Adresse IP du terminal invalide", "Terminal de paiement")
            Return False
        End If
        ' Fails for empty or non-numeric text, read as 0, and for values such as 70000.
        If Port < 1 OrElse Port > 65535 Then
            SyvozaMessage.Show("Port du terminal invalide", "Terminal de paiement")
            Return False
        End If
        Return True
    End Function

End Class
