Imports System.Drawing
Imports Syvoza.slBase
Imports Syvoza.slConfigMgr

Public Class ConfigurationTests

    ''' <summary>
    ''' Resolves a name against the test assembly's folder, where Write is expected to create the
    ''' configuration files, as the File.Exists checks below show.
    ''' </summary>
    Private Shared Function ConfigFile(ByVal name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name)
    End Function

    <Fact>
    Public Sub GlobalOptionsAreWrittenOnFirstUseAndReadBack()
        ' Deleting the file first forces the first-use path: constructing cOptions must then write
        ' GlobalConfig.xml and fill in the defaults, such as the SMTP server checked next.
        File.Delete(ConfigFile("GlobalConfig.xml"))
        Dim first As New cOptions
        Assert.True(File.Exists(ConfigFile("GlobalConfig.xml")))
        Assert.Equal("smtp.wanadoo.fr", first.opt.m_SMTPServer)

        ' Only two fields are changed, so the checks on the port (25), the label port ("LPT1") and
        ' the visual style show that the untouched fields survive the round trip through the file.
        Dim changed As cOptions.gOpt = first.opt
        changed.m_SMTPServer = "smtp.boutique.fr"
        changed.m_mainWindowBackColor = Color.Beige.ToArgb
        ConfigurationManager.Write("GlobalConfig", changed)

        Dim second As New cOptions
        Assert.Equal("smtp.boutique.fr", second.opt.m_SMTPServer)
        Assert.Equal(Color.Beige.ToArgb, second.opt.m_mainWindowBackColor)
        Assert.Equal(25, second.opt.m_SMTPPort)
        Assert.Equal("LPT1", second.opt.m_portEtiqFileFormat)
        Assert.Equal(first.opt.m_visualStyle, second.opt.m_visualStyle)
    End Sub

    <Fact>
    Public Sub NamedObjectsComeBackWithTheirFieldsAndEntries()
        Dim info As New cBasePoste.gPosteInfo With {.m_posteName = "Caisse 1", .m_idMag = 3, .m_distant = True,
            .m_lastExec = New Date(2024, 5, 6, 7, 8, 9), .m_MagPays = "FR"}
        ConfigurationManager.Write("PosteInfo", info)
        Dim modules As New Hashtable From {{"Syvoza.slBase.cOptions", 0}, {"Syvoza.Caisse.frmVente", 2}}
        ConfigurationManager.Write("ModuleList", modules)

        ' Assert.Equal compares the whole structure field by field, including the date down to the
        ' second, so any field lost in writing fails here.
        Assert.Equal(info, CType(ConfigurationManager.Read("PosteInfo"), cBasePoste.gPosteInfo))
        Dim readModules As Hashtable = CType(ConfigurationManager.Read("ModuleList"), Hashtable)
        Assert.Equal(2, readModules.Count)
        Assert.Equal(2, readModules("Syvoza.Caisse.frmVente"))
        ' A name that was never written reads back as Nothing rather than raising an error.
        Assert.Null(ConfigurationManager.Read("DateShortcuts"))
    End Sub

    <Fact>
    Public Sub VersionedKeyIsKeptInTheProgramsFileAndAnUnreadableFileIsAConfigurationError()
        ' The till backs up and restores CaisseConfig.xml, where CaisseConfig2 is kept.
        File.Delete(ConfigFile("CaisseConfig.xml"))
        ' The key CaisseConfig2 is stored in CaisseConfig.xml, not in a file named after the key,
        ' as the next line checks.
        ConfigurationManager.Write("CaisseConfig2", "posteId=4")
        Assert.True(File.Exists(ConfigFile("CaisseConfig.xml")))
        Assert.Equal("posteId=4", ConfigurationManager.Read("CaisseConfig2"))

        ' Truncated XML with an unclosed element must surface as ConfigurationErrorsException, not
        ' as a Nothing read; the file is then removed so later tests start without it.
        File.WriteAllText(ConfigFile("CaisseConfig.xml"), "<Configuration><Object name=""CaisseConfig2""")
        Assert.Throws(Of System.Configuration.ConfigurationErrorsException)(Function() ConfigurationManager.Read("CaisseConfig2"))
        File.Delete(ConfigFile("CaisseConfig.xml"))
    End Sub

End Class
