' Shows one HTTP transfer as a list row with cells for client, decoded path, status description,
' progress and rate; set ContentLen before BytesSent, since progress appears only once a
' non-negative length is known.
Imports Syvoza.MiniHttpd

Friend Class TransferListItem
    Inherits System.Windows.Forms.ListViewItem
#Region "Propiedades"
    Public Property ResponseTag As HttpResponse

#End Region
#Region "Constructeurs"
    Public Sub New()
        ' The six-element array creates cells 0 to 5 that the setters index.
        MyBase.New(New String(5) {})
    End Sub
#End Region
#Region "Propriétés"
    Property Client As String
        Get
            Return Me.SubItems(0).Text
        End Get

        Set(value As String)
            Me.SubItems(0).Text = value
        End Set
    End Property

    WriteOnly Property Uri As Uri
        Set(ByVal value As Uri)
            Me.SubItems(1).Text = UrlEncoding.Decode(value.PathAndQuery)
        End Set
    End Property

    WriteOnly Property ResponseCode As String
        Set(ByVal value As String)
            Me.SubItems(2).Text = StatusCodes.GetDescription(value)
        End Set
    End Property

    WriteOnly Property ContentLen As Long
        Set(ByVal value As Long)
            mContentLength = value
        End Set
    End Property

    ''' <summary>
    ''' Minus one means unknown length, so BytesSent changes nothing until ContentLen is set.
    ''' </summary>
    Dim mContentLength As Long = -1
    WriteOnly Property BytesSent As Long
        Set(ByVal value As Long)
            If mContentLength >= 0 Then
                ' Checking completion first means a zero length never reaches the division.
                If value = mContentLength Then
                    Me.SubItems(3).Text = ReadableDataLength.Calculate(value) & " effectué"
                    Me.SubItems(4).Text = ""
                Else
                    ' For example, 500 of 2000 bytes shows 25.00%.
                    Me.SubItems(3).Text = String.Format("{0} de {1} ({2}%)", ReadableDataLength.Calculate(value), ReadableDataLength.Calculate(mContentLength), (New Decimal(value) / New Decimal(mContentLength) * 100D).ToString("0.00"))
                    ' The rate is the bytes sent since the previous update.
                    Me.SubItems(4).Text = ReadableDataLength.Calculate(value - mLastBytesSent) & "/s"
                End If
                mLastBytesSent = value
                ' Once all bytes are sent, the row drops its response reference.
                If value = mContentLength Then ResponseTag = Nothing
            End If
        End Set
    End Property
    Dim mLastBytesSent As Long
#End Region

End Class
