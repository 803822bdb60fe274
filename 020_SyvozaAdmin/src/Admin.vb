''' <summary>
''' Holds the admin settings in one structure: script, import and image folders, command display and
''' confirmation flags, license text and visual style.
''' </summary>
Public Module Admin

#Region "Structure pour stocker les options configurables"
    Structure adminOptions
        Public scriptDirectory As String
        Public importDirectory As String
        Public showCmd As Boolean
        Public confirmCommand As Boolean
        Public imageDirectory As String
        Public licenseString As String
        Public visualStyle As Integer
    End Structure
#End Region

End Module
