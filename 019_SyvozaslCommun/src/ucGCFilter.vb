' Combo box control for choosing which sales to include: all sales, store sales or G.C. sales. It
' can be extended with client-only and internal-only modes. The ListItem list is bound with ID as
' the value, so SelectedMode reads the bound mode, and setting it selects by integer id. Each
' selection change is passed on to the owner as GCFilterChanged.
Imports Syvoza.slTools

Public Class ucGCFilter

#Region "Properties"

    Private availableModes As New List(Of ListItem) From {
        New ListItem("Toutes les ventes", GCFilterMode.All),
        New ListItem("Ventes magasins", GCFilterMode.Mag),
        New ListItem("G.C.(Client + interne)", GCFilterMode.GC)
    }

#End Region

#Region "Events"

    Public Event GCFilterChanged(sender As Object, e As EventArgs)

#End Region


#Region "Constructor"
    Public Sub New()
        InitializeComponent()

        With cbGCFilter
            .DisplayMember = "Value"
            .ValueMember = "ID"
            .DataSource = availableModes
        End With
    End Sub
#End Region

#Region "Intialization stuffs"

    ''' <summary>
    ''' Each call appends both modes again, so calling twice lists them twice. The data source is
    ''' cleared and reset so the combo rebinds to the grown list, because a plain List raises no
    ''' change notification.
    ''' </summary>
    Public Sub ExtendGCOptions()
        availableModes.Add(New ListItem("Ventes clients", GCFilterMode.Client))
        availableModes.Add(New ListItem("Ventes internes", GCFilterMode.Interne))
        cbGCFilter.DataSource = Nothing
        cbGCFilter.DataSource = availableModes
        cbGCFilter.Refresh()
    End Sub

#End Region

#Region "Properties"
    Public Property SelectedMode As GCFilterMode
        Get
            Return cbGCFilter.SelectedValue
        End Get
        Set(value As GCFilterMode)
            cbGCFilter.SelectedValue = CInt(value)
        End Set
    End Property

    Public ReadOnly Property IsTypeGC As Boolean
        Get
            ' True for the G.C. mode and its two sub-modes, client and internal.
            Return (SelectedMode = GCFilterMode.GC) Or (SelectedMode = GCFilterMode.Client) Or (SelectedMode = GCFilterMode.Interne)
        End Get
    End Property

    Public ReadOnly Property GetPrintableText As String
        Get
            Select Case SelectedMode
                Case GCFilterMode.All
                    Return "Toutes les ventes"
                Case GCFilterMode.Mag
                    Return "Uniquement les ventes magasins"
                Case GCFilterMode.GC
                    Return "Uniquement les ventes G.C. (Interne + Client)"
                Case GCFilterMode.Interne
                    Return "Uniquement les ventes Internes"
                Case GCFilterMode.Client
                    Return "Uniquement les ventes Clients"
                ' Reached only for a mode not in the list above, such as when nothing is selected.
                Case Else : Return Nothing
            End Select
        End Get
    End Property

#End Region

#Region "Control Events"
    Private Sub cbGCFilter_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cbGCFilter.SelectedIndexChanged
        RaiseEvent GCFilterChanged(sender, e)
    End Sub
#End Region

End Class
