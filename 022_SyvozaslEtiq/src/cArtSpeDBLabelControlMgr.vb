''' <summary>
''' Maps each special article field to its display name, field length and parameter type.
''' </summary>
Public Class cArtSpeDBLabelControlMgr
    ''' <summary>
    ''' Keyed by the boxed ArtSpeLabelTypeEnum value, each value a cArtSpeDBControlDef; filled once
    ''' in New and afterwards only read by the three getters.
    ''' </summary>
    Protected m_DBCtrlDef As Hashtable

    ''' <summary>
    ''' One field's settings: display name, maximum length and the TypeCode of its parameter; id
    ''' repeats the key it is stored under.
    ''' </summary>
    Private Class cArtSpeDBControlDef
        Public id As ArtSpeLabelTypeEnum
        Public displayName As String
        Public fieldLength As Integer
        Public paramType As TypeCode

        Public Sub New(_id As ArtSpeLabelTypeEnum, _displayName As String, _fieldLength As Integer, _paramType As TypeCode)
            id = _id
            displayName = _displayName
            fieldLength = _fieldLength
            paramType = _paramType
        End Sub

    End Class

    ''' <summary>
    ''' Four fields are registered and only pv is a Double, the others String; adding a key twice
    ''' would make Hashtable.Add throw ArgumentException.
    ''' </summary>
    Public Sub New()
        m_DBCtrlDef = New Hashtable()
        m_DBCtrlDef.Add(ArtSpeLabelTypeEnum.id, New cArtSpeDBControlDef(ArtSpeLabelTypeEnum.id, My.Resources.TxtCode, 6, TypeCode.String))
        m_DBCtrlDef.Add(ArtSpeLabelTypeEnum.mag, New cArtSpeDBControlDef(ArtSpeLabelTypeEnum.mag, My.Resources.TxtMagasin, 20, TypeCode.String))
        m_DBCtrlDef.Add(ArtSpeLabelTypeEnum.libelle, New cArtSpeDBControlDef(ArtSpeLabelTypeEnum.libelle, "Libellé", 25, TypeCode.String))
        m_DBCtrlDef.Add(ArtSpeLabelTypeEnum.pv, New cArtSpeDBControlDef(ArtSpeLabelTypeEnum.pv, My.Resources.TxtPVente, 10, TypeCode.Double))
    End Sub

    ''' <summary>
    ''' Only the four registered ids work: any other gives Nothing from the Hashtable, and reading
    ''' displayName then throws NullReferenceException.
    ''' </summary>
    Public Function GetLabel(id As ArtSpeLabelTypeEnum) As String
        Return DirectCast(m_DBCtrlDef(id), cArtSpeDBControlDef).displayName
    End Function

    Public Function GetSize(id As ArtSpeLabelTypeEnum) As Integer
        Return DirectCast(m_DBCtrlDef(id), cArtSpeDBControlDef).fieldLength
    End Function

    Public Function GetParamType(id As ArtSpeLabelTypeEnum) As TypeCode
        Return DirectCast(m_DBCtrlDef(id), cArtSpeDBControlDef).paramType
    End Function
End Class
