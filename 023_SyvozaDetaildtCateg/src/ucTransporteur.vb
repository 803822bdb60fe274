' A user control that picks a transport zone through three cascading combos: transporteur, then
' grid, then zone. Choosing a transporteur rebinds the grids, choosing a grid rebinds the zones,
' and choosing a zone raises TransportChanged. InitData must run before idZone can be set.
Imports Syvoza.slBase
Imports Syvoza.slCommun
Imports Syvoza.slTools

Public Class ucTransporteur

  Private Sub cbTransporteur_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTransporteur.SelectedIndexChanged
    ' -1 is the "<Aucun>" entry added by InitData.
    If CType(cbTransporteur.SelectedValue, Integer) = -1 Then
      cbGrille.DataSource = Nothing
      cbZone.DataSource = Nothing
    Else
      cbZone.DataSource = Nothing
      cbGrille.DisplayMember = "nom"
      cbGrille.ValueMember = "id"
      cbGrille.DataSource = defs.gTransportManager.GetTarifsTransporteur(CType(cbTransporteur.SelectedValue, Integer))
    End If
  End Sub

  Private Sub cbGrille_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbGrille.SelectedIndexChanged
    ' The index is -1 when the grid list is unbound, and the zones are then left untouched.
    If cbGrille.SelectedIndex = -1 Then Exit Sub
    cbZone.DisplayMember = "Nom"
    cbZone.ValueMember = "id"
    cbZone.DataSource = defs.gTransportManager.GetZonesTarif(CType(cbGrille.SelectedValue, Integer))
  End Sub

  Private Sub cbZone_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbZone.SelectedIndexChanged
    RaiseEvent TransportChanged(sender, e)
  End Sub

  Public Event TransportChanged As EventHandler(Of EventArgs)

  Public Sub InitData()
    ' Without transport data, the combos stay unbound and idZone returns Nothing.
    If gTransportManager.IsEmpty Then
      Me.lblNoTransport.BringToFront()
      Exit Sub
    End If
    Me.lblNoTransport.Visible = False
    Dim transList As List(Of KeyValuePair(Of Integer, String)) = gTransportManager.GetTransporteurList.ToList
    transList.Insert(0, New KeyValuePair(Of Integer, String)(-1, "<Aucun>"))
    cbTransporteur.DisplayMember = "value"
    cbTransporteur.ValueMember = "key"
    cbTransporteur.DataSource = transList
  End Sub

  <System.ComponentModel.Browsable(False)> _
  Public Property idZone() As Integer?
    Get
      If cbZone.DataSource Is Nothing Then Return Nothing
      Return CType(cbZone.SelectedValue, Integer?)
    End Get
    Set(ByVal value As Integer?)
      ' Setting the value does nothing in the designer, when UseTransporteur is off, or before
      ' InitData has filled cbTransporteur.
      If Not Me.DesignMode AndAlso gGlobalOptions.UseTransporteur AndAlso Not gTransportManager.IsEmpty AndAlso cbTransporteur.Items.Count <> 0 Then
        If value.HasValue = False Then
          cbTransporteur.SelectedIndex = 0
          cbGrille.DataSource = Nothing
          cbZone.DataSource = Nothing
          Exit Property
        End If
        ' A zone whose tarif no longer exists triggers a warning and resets, just as Nothing does.
        Dim tarif As Transport.Tarif = gTransportManager.GetTarifFromZone(value.Value)
        If tarif Is Nothing Then
          SyvozaMessage.Show("La grille ou la zone tarifaire a été effacée. Choisissez un autre transporteur et une zone de tarif", "Tansporteur")
          cbTransporteur.SelectedIndex = 0
          cbGrille.DataSource = Nothing
          cbZone.DataSource = Nothing
          Exit Property
        End If

        ' The transporteur is selected first, then the grids and zones are bound and selected in
        ' order, because each selection needs the list bound just before it.
        cbTransporteur.SelectedValue = tarif.idT
        cbGrille.DisplayMember = "nom"
        cbGrille.ValueMember = "id"
        cbGrille.DataSource = gTransportManager.GetTarifsTransporteur(tarif.idT)
        cbGrille.SelectedValue = tarif.id
        cbZone.DisplayMember = "Nom"
        cbZone.ValueMember = "id"
        cbZone.DataSource = tarif.Zones
        cbZone.SelectedValue = value
      End If
    End Set
  End Property

  <System.ComponentModel.Browsable(False)> _
  Public ReadOnly Property idTarif() As Integer
    Get
      ' With no grid selected, SelectedValue is Nothing and the conversion yields 0.
      Return CType(cbGrille.SelectedValue, Integer)
    End Get
  End Property

End Class
