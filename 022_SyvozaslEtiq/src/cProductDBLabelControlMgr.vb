''' <summary>
''' Lookup table of the product fields a database label can show, each with a display name, a width
''' in characters and a value type. The constructor fills a Hashtable keyed by ProductLabelTypeEnum.
''' GetLabel, GetSize and GetParamType each read one field of an entry, so a label takes its
''' placeholder text, default size and formatting from the same entry. Entries are fixed at
''' construction, and every instance builds its own table.
''' </summary>
Public Class cProductDBLabelControlMgr
    ''' <summary>
    ''' One table entry; id repeats the key under which it is stored.
    ''' </summary>
    Private Class cEtiqDBControlDef
        Public id As ProductLabelTypeEnum
        Public displayName As String
        Public fieldLength As Integer
        Public paramType As TypeCode
        Public Sub New(ByVal _id As ProductLabelTypeEnum, ByVal _displayName As String, ByVal _fieldLength As Integer, ByVal _paramType As TypeCode)
            id = _id
            displayName = _displayName
            fieldLength = _fieldLength
            paramType = _paramType
        End Sub
    End Class

    ''' <summary>
    ''' Keyed by the boxed enum value. Hashtable.Add throws on a duplicate key, so each id can
    ''' appear only once.
    ''' </summary>
    Protected m_DBCtrlDef As New Hashtable

    Public Sub New()
        ' Display names come from resources up to pvMinCode and observation; the entries from pr1
        ' on use literal text.
        m_DBCtrlDef.Add(ProductLabelTypeEnum.mag, New cEtiqDBControlDef(ProductLabelTypeEnum.mag, My.Resources.TxtMagasin, 20, TypeCode.String))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.fourn, New cEtiqDBControlDef(ProductLabelTypeEnum.fourn, My.Resources.TxtFournisseur, 20, TypeCode.String))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.model, New cEtiqDBControlDef(ProductLabelTypeEnum.model, My.Resources.TxtModele, 15, TypeCode.String))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.cat, New cEtiqDBControlDef(ProductLabelTypeEnum.cat, My.Resources.TxtCategorie, 15, TypeCode.String))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.scat, New cEtiqDBControlDef(ProductLabelTypeEnum.scat, My.Resources.TxtSousCateg, 15, TypeCode.String))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.couleur, New cEtiqDBControlDef(ProductLabelTypeEnum.couleur, My.Resources.TxtCouleur, 10, TypeCode.String))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.taille, New cEtiqDBControlDef(ProductLabelTypeEnum.taille, My.Resources.TxtTaille, 5, TypeCode.String))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.longueur, New cEtiqDBControlDef(ProductLabelTypeEnum.longueur, My.Resources.TxtLongueur, 5, TypeCode.String))
        ' The width feeds GetSize, which the label classes use as the starting maximum size.
        m_DBCtrlDef.Add(ProductLabelTypeEnum.pv, New cEtiqDBControlDef(ProductLabelTypeEnum.pv, My.Resources.TxtPVente, 10, TypeCode.Double))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.pvs, New cEtiqDBControlDef(ProductLabelTypeEnum.pvs, My.Resources.TxtPVSolde, 10, TypeCode.Double))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.initiales, New cEtiqDBControlDef(ProductLabelTypeEnum.initiales, My.Resources.TxtMag, 3, TypeCode.String))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.idArt, New cEtiqDBControlDef(ProductLabelTypeEnum.idArt, My.Resources.TxtCode, 6, TypeCode.String))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.EAN, New cEtiqDBControlDef(ProductLabelTypeEnum.EAN, My.Resources.TxtCodeEAN, 13, TypeCode.String))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.idFourn, New cEtiqDBControlDef(ProductLabelTypeEnum.idFourn, My.Resources.TxtCF, 3, TypeCode.String))
        ' In cBaseDBLabel.GetDisplayText, a width of 3 makes the placeholder show three characters
        ' of the name, padded with X when the name is shorter.
        m_DBCtrlDef.Add(ProductLabelTypeEnum.datePrint, New cEtiqDBControlDef(ProductLabelTypeEnum.datePrint, My.Resources.TxtDate, 3, TypeCode.String))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.crit, New cEtiqDBControlDef(ProductLabelTypeEnum.crit, My.Resources.TxtCriteres, 8, TypeCode.String))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.paCode, New cEtiqDBControlDef(ProductLabelTypeEnum.paCode, My.Resources.TxtPAchat, 10, TypeCode.Double))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.txMarqueCode2, New cEtiqDBControlDef(ProductLabelTypeEnum.txMarqueCode2, My.Resources.TxtTM, 4, TypeCode.Double))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.pvMinCode, New cEtiqDBControlDef(ProductLabelTypeEnum.pvMinCode, My.Resources.TxtPVMin, 10, TypeCode.Double))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.observation, New cEtiqDBControlDef(ProductLabelTypeEnum.observation, My.Resources.TxtObservations, 25, TypeCode.String))
        ' Worked example: in cBaseDBLabel.GetDisplayText, "P.R. 1" with width 10 becomes "[P.R.
        ' 1XXXX]".
        m_DBCtrlDef.Add(ProductLabelTypeEnum.pr1, New cEtiqDBControlDef(ProductLabelTypeEnum.pr1, "P.R. 1", 10, TypeCode.Double))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.pr2, New cEtiqDBControlDef(ProductLabelTypeEnum.pr2, "P.R. 2", 10, TypeCode.Double))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.pr3, New cEtiqDBControlDef(ProductLabelTypeEnum.pr3, "P.R. 3", 10, TypeCode.Double))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.pr4, New cEtiqDBControlDef(ProductLabelTypeEnum.pr4, "P.R. 4", 10, TypeCode.Double))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.pr5, New cEtiqDBControlDef(ProductLabelTypeEnum.pr5, "P.R. 5", 10, TypeCode.Double))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.pvUnit, New cEtiqDBControlDef(ProductLabelTypeEnum.pvUnit, "P.V.U.", 10, TypeCode.Double))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.unite, New cEtiqDBControlDef(ProductLabelTypeEnum.unite, "Unité", 5, TypeCode.String))
        ' With width 7, "% remise" (8 characters) is cut to "% remis" and shown as "[% REMIS]".
        m_DBCtrlDef.Add(ProductLabelTypeEnum.pourcentRemise, New cEtiqDBControlDef(ProductLabelTypeEnum.pourcentRemise, "% remise", 7, TypeCode.Double))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.couleur2, New cEtiqDBControlDef(ProductLabelTypeEnum.couleur2, "Couleur 2", 10, TypeCode.String))
        m_DBCtrlDef.Add(ProductLabelTypeEnum.emplacement, New cEtiqDBControlDef(ProductLabelTypeEnum.emplacement, "Emplacement", 20, TypeCode.String))
    End Sub

    ''' <summary>
    ''' For an id with no entry, Item returns Nothing and reading displayName then raises
    ''' NullReferenceException. The same holds for GetSize and GetParamType.
    ''' </summary>
    Public Function GetLabel(ByVal id As ProductLabelTypeEnum) As String
        Return (CType(m_DBCtrlDef.Item(id), cEtiqDBControlDef)).displayName
    End Function

    ''' <summary>
    ''' Width in characters, used as a label's maximum size.
    ''' </summary>
    Public Function GetSize(ByVal id As ProductLabelTypeEnum) As Integer
        Return (CType(m_DBCtrlDef.Item(id), cEtiqDBControlDef)).fieldLength
    End Function

    ''' <summary>
    ''' Tells callers whether the value is a Double or a String, so they can choose how to format
    ''' it.
    ''' </summary>
    Public Function GetParamType(ByVal id As ProductLabelTypeEnum) As TypeCode
        Return (CType(m_DBCtrlDef.Item(id), cEtiqDBControlDef)).paramType
    End Function

End Class
