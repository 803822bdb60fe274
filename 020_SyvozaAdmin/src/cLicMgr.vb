Imports Syvoza.slCommun
Imports Syvoza.slConnect.defs

''' <summary>
''' The licence of the installation: how many tills (stores) and back-office stations it allows,
''' demo mode, the resale-price features, and the iPhone and web codes derived for the company.
''' A licence is issued and signed by the maker with a key of its own, which is not part of this
''' program: no licence verifies here (ChangeLicense refuses every key), so the program runs as it
''' does unlicensed, in demo mode with its limits, and the iPhone and web codes match no key typed.
''' </summary>
Public Class cLicMgr
    ''' <summary>Limits of the demo: one store with its till (DEMO_CAISSE) and one station (DEMO_DETAIL).</summary>
    Public Const DemoMaxCaisse As Integer = 1
    Public Const DemoMaxDetail As Integer = 1

    Private _licensed As Boolean
    Private _maxCaisse As Integer = DemoMaxCaisse
    Private _maxDetail As Integer = DemoMaxDetail
    Private _canUsePR As Boolean

    Public Sub New()
        ' The licence stored by a previous ChangeLicense is checked again at each start.
        Dim key As String = adminOpt.licenseString
        If String.IsNullOrEmpty(key) AndAlso gTxMgr IsNot Nothing AndAlso gTxMgr.isConnected Then
            key = cMiscOpt.GetOption("license")
        End If
        If Not String.IsNullOrEmpty(key) Then ChangeLicense(key, MachineID)
    End Sub

    ''' <summary>Most stores, each with its till, the licence allows.</summary>
    Public ReadOnly Property MaxCaisse() As Integer
        Get
            Return _maxCaisse
        End Get
    End Property

    ''' <summary>Most back-office stations the licence allows.</summary>
    Public ReadOnly Property MaxDetail() As Integer
        Get
            Return _maxDetail
        End Get
    End Property

    Public ReadOnly Property IsDemo() As Boolean
        Get
            Return Not _licensed
        End Get
    End Property

    ''' <summary>The resale-price features (PR, G.C. numbering).</summary>
    Public ReadOnly Property CanUsePR() As Boolean
        Get
            Return _canUsePR
        End Get
    End Property

    ''' <summary>The machine a licence is tied to: the one stored for an Azure database, else this computer.</summary>
    Public ReadOnly Property MachineID() As String
        Get
            If gDBConfigMgr IsNot Nothing AndAlso gDBConfigMgr.AzureDB AndAlso gTxMgr IsNot Nothing AndAlso gTxMgr.isConnected Then
                Dim stored As String = cMiscOpt.GetOption("licMachineId")
                If Not String.IsNullOrEmpty(stored) Then Return stored
            End If
            Return Environment.MachineName
        End Get
    End Property

    Public Function GetLicenseDesc() As String
        If IsDemo Then
            Return String.Format("Version de démonstration : {0} magasin(s), {1} poste(s) de détail. Contactez Syvoza pour obtenir une licence.", MaxCaisse, MaxDetail)
        End If
        Return String.Format("Licence : {0} magasin(s), {1} poste(s) de détail{2}.", MaxCaisse, MaxDetail, If(CanUsePR, ", prix de revente", ""))
    End Function

    ''' <summary>
    ''' Checks a licence key for this machine and takes its limits when it is valid. The key is
    ''' signed by the maker; the means to verify it are not part of this program, so every key is
    ''' refused and the limits stay those of the demo.
    ''' </summary>
    Public Function ChangeLicense(ByVal key As String, ByVal machineId As String) As Boolean
        _licensed = False
        _maxCaisse = DemoMaxCaisse
        _maxDetail = DemoMaxDetail
        _canUsePR = False
        Return False
    End Function

    ''' <summary>Without a licence no code is issued: a new random value each time, which no key typed matches.</summary>
    Private Shared Function NoLicenceCode() As String
        Return Guid.NewGuid().ToString("N")
    End Function

    ''' <summary>The code of the iPhone application for this database (also the company code); issued with the licence.</summary>
    Public Function GetiPhoneCode(ByVal dbName As String) As String
        Return NoLicenceCode()
    End Function

    ''' <summary>The code of the web site for this database; issued with the licence.</summary>
    Public Function GetWebCode(ByVal dbName As String) As String
        Return NoLicenceCode()
    End Function
End Class
