''' <summary>
''' Maps each parcel field to its display name, field length and parameter type.
''' </summary>
Public Class cColisDBLabelControlMgr
    ''' <summary>
    ''' Keyed by the boxed ColisLabelTypeEnum value, each value a cColisDBControlDef; filled in New
    ''' and afterwards only read.
    ''' </summary>
    Protected m_DBCtrlDef As Hashtable

    ''' <summary>
    ''' One parcel field: display name, maximum length and parameter TypeCode; id repeats the
    ''' Hashtable key it is stored under.
    ''' </summary>
    Private Class cColisDBControlDef
        Public id As ColisLabelTypeEnum
        Public displayName As String
        Public fieldLength As Integer
        Public paramType As TypeCode

        Public Sub New(_id As ColisLabelTypeEnum, _displayName As String, _fieldLength As Integer, _paramType As TypeCode)
            id = _id
            displayName = _displayName
            fieldLength = _fieldLength
            paramType = _paramType
        End Sub

    End Class

    ''' <summary>
    ''' Ten fields are registered. Lengths: idColis and ean 13, idArt 6, quantite 5, pv and prCode
    ''' 10, the text fields 20 or 25. Only pv and prCode are Double; quantite is stored as String.
    ''' Adding a key twice would make Hashtable.Add throw ArgumentException.
    ''' </summary>
    Public Sub New()
        m_DBCtrlDef = New Hashtable()
        m_DBCtrlDef.Add(ColisLabelTypeEnum.idColis, New cColisDBControlDef(ColisLabelTypeEnum.idColis, My.Resources.TxtCode, 13, TypeCode.String))
        m_DBCtrlDef.Add(ColisLabelTypeEnum.mag, New cColisDBControlDef(ColisLabelTypeEnum.mag, My.Resources.TxtMagasin, 20, TypeCode.String))
        m_DBCtrlDef.Add(ColisLabelTypeEnum.nom, New cColisDBControlDef(ColisLabelTypeEnum.nom, My.Resources.TxtNom, 25, TypeCode.String))
        m_DBCtrlDef.Add(ColisLabelTypeEnum.ean, New cColisDBControlDef(ColisLabelTypeEnum.ean, My.Resources.TxtCodeEAN, 13, TypeCode.String))
        m_DBCtrlDef.Add(ColisLabelTypeEnum.pv, New cColisDBControlDef(ColisLabelTypeEnum.pv, My.Resources.TxtPVente, 10, TypeCode.Double))
        m_DBCtrlDef.Add(ColisLabelTypeEnum.quantite, New cColisDBControlDef(ColisLabelTypeEnum.quantite, "Quantité", 5, TypeCode.String))
        m_DBCtrlDef.Add(ColisLabelTypeEnum.grille, New cColisDBControlDef(ColisLabelTypeEnum.grille, "Grille", 20, TypeCode.String))
        m_DBCtrlDef.Add(ColisLabelTypeEnum.colisage, New cColisDBControlDef(ColisLabelTypeEnum.colisage, "Colisage", 20, TypeCode.String))
        m_DBCtrlDef.Add(ColisLabelTypeEnum.idArt, New cColisDBControlDef(ColisLabelTypeEnum.idArt, "1er article", 6, TypeCode.String))
        m_DBCtrlDef.Add(ColisLabelTypeEnum.prCode, New cColisDBControlDef(ColisLabelTypeEnum.prCode, "P.R. codé", 10, TypeCode.Double))
    End Sub

    ''' <summary>
    ''' Precondition for all three getters: id must be one of the ten registered keys; otherwise the
    ''' lookup yields Nothing and the field access throws NullReferenceException.
    ''' </summary>
    Public Function GetLabel(id As ColisLabelTypeEnum) As String
        Return DirectCast(m_DBCtrlDef(id), cColisDBControlDef).displayName
    End Function

    Public Function GetSize(id As ColisLabelTypeEnum) As Integer
        Return DirectCast(m_DBCtrlDef(id), cColisDBControlDef).fieldLength
    End Function

    ''' <summary>
    ''' Tells the caller how to type the value it passes for this field, e.g. TypeCode.Double for pv
    ''' and prCode, TypeCode.String for ean.
    ''' </summary>
    Public Function GetParamType(id As ColisLabelTypeEnum) As TypeCode
        Return DirectCast(m_DBCtrlDef(id), cColisDBControlDef).paramType
    End Function
End Class
