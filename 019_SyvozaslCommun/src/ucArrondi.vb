' Groups a rounding-type list, a rounding-direction list and a unit box into one control, and
' turns their current selection into a rounded amount through Utils.ComputeArrondiValue.
' InitControl must run before the type or sens setters, because it fills both lists and binds
' their values to each item's ID. Each inner change is re-raised as TypeChanged, SensChanged or
' UniteChanged, with the inner control as sender. A type change also enables or disables the other
' two inputs.
Imports Syvoza.slBase
Imports Syvoza.slTools

Public Class ucArrondi

    Public Event TypeChanged As EventHandler(Of System.EventArgs)
    Public Event SensChanged As EventHandler(Of System.EventArgs)
    Public Event UniteChanged As EventHandler(Of System.EventArgs)


    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Syvoza")> _
    <System.ComponentModel.Description("Titre du contrôle")> _
    Public Overridable Property Title() As String
        Get
            ' The title is the group box caption, and it is shown in the designer under the Syvoza
            ' category.
            Return gbArrondi.Text
        End Get
        Set(ByVal value As String)
            gbArrondi.Text = value
        End Set
    End Property

    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

    Public Sub InitControl()

        ' Création de la liste des types d'arrondi
        Dim typeList As New List(Of ListItem)
        ' Aucun arrondi
        typeList.Add(New ListItem(My.Resources.TxtArrondiAucunArrondi, TypeArrondi.AucunArrondi))
        ' Arrondir au 10 EMe d euro
        typeList.Add(New ListItem(My.Resources.TxtArrondiAu10emDEuro, TypeArrondi.ArrondiAu10emDEuro))
        ' Arrondir au 12 euro
        typeList.Add(New ListItem(My.Resources.TxtArrondiAu12Euro, TypeArrondi.ArrondiAu12Euro))
        ' Arrondir au euro
        typeList.Add(New ListItem(My.Resources.TxtArrondiALEuro, TypeArrondi.ArrondiAuxEuros))
        ' Arrondir à l'unité
        typeList.Add(New ListItem(My.Resources.TxtArrondiUniteDEuroFixe, TypeArrondi.ArrondiAunite))
        ' Arrondir à 0 ou 5 euros
        typeList.Add(New ListItem(My.Resources.TxtArrondiA0Ou5Euros, TypeArrondi.ArrondiA05Euros))
        ' Affectation de la liste
        With cbType
            .DisplayMember = "Value"
            .ValueMember = "ID"
            ' The order of the items matters: cbType_SelectedIndexChanged tests index 0 (no
            ' rounding) and index 4 (unit), not the selected values.
            .DataSource = typeList
        End With

        ' Création de la liste des sens d'arrondi
        Dim sensList As New List(Of ListItem)
        ' Le plus proche
        sensList.Add(New ListItem(My.Resources.TxtArrondiLePlusProche, SensArrondi.Proche))
        ' Inférieur
        sensList.Add(New ListItem(My.Resources.TxtArrondiInferieur, SensArrondi.Inferieur))
        ' Supérieur 
        sensList.Add(New ListItem(My.Resources.TxtArrondiSuperieur, SensArrondi.Superieur))
        ' Affectation de la liste
        With cbSens
            .DisplayMember = "Value"
            .ValueMember = "ID"
            .DataSource = sensList
        End With
    End Sub

    Public Function ComputeValue(ByVal val As Double) As Double
        ' Reads the three current selections on every call, so the result always follows what is
        ' selected at that moment.
        Return Utils.ComputeArrondiValue(val, [type], sens, unite)
    End Function

    Public Property [type]() As TypeArrondi
        Get
            Return cbType.SelectedValue
        End Get
        Set(ByVal value As TypeArrondi)
            ' Passes the integer code, which the list matches against each item's ID.
            cbType.SelectedValue = CInt(value)
        End Set
    End Property

    Public Property sens() As SensArrondi
        Get
            Return cbSens.SelectedValue
        End Get
        Set(ByVal value As SensArrondi)
            cbSens.SelectedValue = CInt(value)
        End Set
    End Property

    Public Property unite() As Int32
        Get
            ' An empty unit box holds DBNull and reads as 0.
            Return If(tbUnite.Value Is DBNull.Value, 0, CInt(tbUnite.Value))
        End Get
        Set(ByVal value As Int32)
            tbUnite.Value = value
        End Set
    End Property

    Private Sub cbType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbType.SelectedIndexChanged
        ' Handlers run before the Enabled changes below, so they still see the previous enabled
        ' state of cbSens and tbUnite.
        RaiseEvent TypeChanged(sender, e)
        If cbType.SelectedIndex = 0 Then
            ' pas d'arrondi
            cbSens.Enabled = False
        Else
            cbSens.Enabled = True
        End If
        ' Only the unit type lets the user enter an amount. Every other type disables the box but
        ' leaves its value in place.
        If cbType.SelectedIndex = 4 Then
            ' Montant fixe
            tbUnite.Enabled = True
        Else
            tbUnite.Enabled = False
        End If
    End Sub

    Private Sub cbSens_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSens.SelectedIndexChanged
        RaiseEvent SensChanged(sender, e)
    End Sub

    Private Sub tbUnite_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbUnite.ValueChanged
        RaiseEvent UniteChanged(sender, e)
    End Sub

End Class
