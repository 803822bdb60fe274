''' <summary>
''' Holds a table of loyalty-card fields that can appear on a label, keyed by FidelLabelTypeEnum,
''' giving each field a display name, a maximum field length and a parameter type. The constructor
''' fills the table once, and each getter reads one attribute of a single entry.
''' </summary>
Public Class cFidelDBLabelControlMgr
    Protected m_DBCtrlDef As Hashtable

    Private Class cFidelDBControlDef
        Public id As FidelLabelTypeEnum
        Public displayName As String
        Public fieldLength As Integer
        Public paramType As TypeCode

        Public Sub New(_id As FidelLabelTypeEnum, _displayName As String, _fieldLength As Integer, _paramType As TypeCode)
            id = _id
            displayName = _displayName
            fieldLength = _fieldLength
            paramType = _paramType
        End Sub

    End Class

    Public Sub New()
        ' Every field is typed as a string; most display names come from resources, but the
        ' numInterne and txFixe names are literal text. Hashtable.Add throws if an enum value is
        ' entered twice.
        m_DBCtrlDef = New Hashtable()
        m_DBCtrlDef.Add(FidelLabelTypeEnum.id, New cFidelDBControlDef(FidelLabelTypeEnum.id, My.Resources.TxtNumero, 6, TypeCode.String))
        m_DBCtrlDef.Add(FidelLabelTypeEnum.mag, New cFidelDBControlDef(FidelLabelTypeEnum.mag, My.Resources.TxtMagasin, 20, TypeCode.String))
        m_DBCtrlDef.Add(FidelLabelTypeEnum.intitule, New cFidelDBControlDef(FidelLabelTypeEnum.intitule, My.Resources.TxtIntitule, 7, TypeCode.String))
        m_DBCtrlDef.Add(FidelLabelTypeEnum.nom, New cFidelDBControlDef(FidelLabelTypeEnum.nom, My.Resources.TxtNom, 20, TypeCode.String))
        m_DBCtrlDef.Add(FidelLabelTypeEnum.prenom, New cFidelDBControlDef(FidelLabelTypeEnum.prenom, My.Resources.TxtPrenom, 20, TypeCode.String))
        m_DBCtrlDef.Add(FidelLabelTypeEnum.adr, New cFidelDBControlDef(FidelLabelTypeEnum.adr, My.Resources.TxtAdresse, 100, TypeCode.String))
        m_DBCtrlDef.Add(FidelLabelTypeEnum.cp, New cFidelDBControlDef(FidelLabelTypeEnum.cp, My.Resources.TxtCP, 10, TypeCode.String))
        m_DBCtrlDef.Add(FidelLabelTypeEnum.ville, New cFidelDBControlDef(FidelLabelTypeEnum.ville, My.Resources.TxtVille, 20, TypeCode.String))
        m_DBCtrlDef.Add(FidelLabelTypeEnum.pays, New cFidelDBControlDef(FidelLabelTypeEnum.pays, My.Resources.TxtPays, 20, TypeCode.String))
        m_DBCtrlDef.Add(FidelLabelTypeEnum.dateCreation, New cFidelDBControlDef(FidelLabelTypeEnum.dateCreation, My.Resources.TxtDateCreation, 10, TypeCode.String))
        m_DBCtrlDef.Add(FidelLabelTypeEnum.adr2, New cFidelDBControlDef(FidelLabelTypeEnum.adr2, My.Resources.TxtAdresse2, 100, TypeCode.String))
        m_DBCtrlDef.Add(FidelLabelTypeEnum.nomComplet, New cFidelDBControlDef(FidelLabelTypeEnum.nomComplet, My.Resources.TxtNomComplet, 47, TypeCode.String))
        m_DBCtrlDef.Add(FidelLabelTypeEnum.numInterne, New cFidelDBControlDef(FidelLabelTypeEnum.numInterne, "Numéro", 50, TypeCode.String))
        m_DBCtrlDef.Add(FidelLabelTypeEnum.txFixe, New cFidelDBControlDef(FidelLabelTypeEnum.txFixe, "Tx Remise", 10, TypeCode.String))

    End Sub

    ''' <summary>
    ''' An id with no entry makes the Hashtable return Nothing, and reading displayName from it then
    ''' throws a NullReferenceException; GetSize and GetParamType fail the same way.
    ''' </summary>
    Public Function GetLabel(id As FidelLabelTypeEnum) As String

        Return DirectCast(m_DBCtrlDef(id), cFidelDBControlDef).displayName

    End Function

    ''' <summary>
    ''' For example, adr and adr2 both return 100 and id returns 6.
    ''' </summary>
    Public Function GetSize(id As FidelLabelTypeEnum) As Integer

        Return DirectCast(m_DBCtrlDef(id), cFidelDBControlDef).fieldLength

    End Function

    Public Function GetParamType(id As FidelLabelTypeEnum) As TypeCode

        Return DirectCast(m_DBCtrlDef(id), cFidelDBControlDef).paramType

    End Function
End Class
