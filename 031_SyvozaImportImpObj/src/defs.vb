''' <summary>
''' The importer's shared state: the two import controls the program puts in, its window title,
''' the folders of the old till's files and the managers of the run and of the options.
''' </summary>
Public Module defs

    Public categClass As cBaseImportCat
    Public caisseClass As cBaseImportCaisse
    Public windowsTitle As String = "Importation des données"

    ''' <summary>Folder of the category file categ.dat.</summary>
    Public rootDir As String
    ''' <summary>Folder of the till files sc*.??.</summary>
    Public caisseDir As String

    Public importMgr As New cImportMgr
    Public importOptMgr As New cImportOptMgr

End Module

''' <summary>What the window asks of the running import and what it reads back.</summary>
Public Class cImportMgr
    ''' <summary>Partial import: existing rows are updated, not duplicated.</summary>
    Public isPartial As Boolean
    ''' <summary>Set by the Stop button; the import loops end on it.</summary>
    Public stopNow As Boolean
    ''' <summary>Names are normalized in the preview as they are on import.</summary>
    Public checkDataOnDisplay As Boolean = True
    ''' <summary>Set by the window's timer: the preview grid repaints.</summary>
    Public refreshDisplay As Boolean
    ''' <summary>A file that fails ends the whole import.</summary>
    Public stopOnFatalError As Boolean
    ''' <summary>Highest message level shown.</summary>
    Public warningLevel As warningLevelEnum = warningLevelEnum.debug
    ''' <summary>The till files chosen in the window; all sc*.?? files of caisseDir when empty.</summary>
    Public selectedFiles As New ArrayList
End Class

''' <summary>The import options (folders, stop on a failing file), kept in ImportConfig.xml beside the program.</summary>
Public Class cImportOptMgr

    Public Structure ImportOpt
        Dim rootDir As String
        Dim caisseDir As String
        Dim stopOnFatalError As Boolean
    End Structure

    Private Const ConfigName As String = "ImportConfig"

    Public opt As ImportOpt

    Public Sub LoadOptions()
        Dim stored As Object = Syvoza.slConfigMgr.ConfigurationManager.Read(ConfigName)
        If stored IsNot Nothing Then opt = CType(stored, ImportOpt)
        importMgr.stopOnFatalError = opt.stopOnFatalError
    End Sub

    Public Sub SaveOptions()
        Syvoza.slConfigMgr.ConfigurationManager.Write(ConfigName, opt)
    End Sub

    ''' <summary>Valid once the folder of categ.dat is set.</summary>
    Public ReadOnly Property IsValid() As Boolean
        Get
            Return Not String.IsNullOrEmpty(opt.rootDir)
        End Get
    End Property

End Class
