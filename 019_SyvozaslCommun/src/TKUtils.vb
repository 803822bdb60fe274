Namespace Global.Syvoza.slConnect

    ''' <summary>
    ''' Type codes used to filter FournMag rows.
    ''' </summary>
    Public NotInheritable Class TKUtils
        ''' <summary>
        ''' FournMag.type of the suppliers.
        ''' </summary>
        Public Const TK_FOURN_FILTER As Byte = Syvoza.slCommun.MFTypes.Fournisseur
    End Class

End Namespace
