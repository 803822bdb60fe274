Imports Syvoza.slBase
Imports Syvoza.slTools
Imports Syvoza.slConnect
Imports Syvoza.slConfigMgr
Imports System.ComponentModel
Imports Microsoft.VisualBasic.DateAndTime

Public Class cPoste
  Inherits cBasePoste

#Region "Constructeur"

  ''' <summary>
  ''' Only the id is stored here; Initialize must run before any posteInfo field or LoginName is
  ''' read.
  ''' </summary>
  Public Sub New(idPoste As Integer)
    MyBase.New
    PosteId = idPoste
  End Sub

#End Region

#Region "Initialisation"

  Public Overrides Function Initialize(shouldConnect As Boolean) As Boolean
    ' An id of zero means no workstation is selected, so Initialize returns True without
    ' connecting, reading or saving anything.
    If PosteId = 0 Then Return True
    If shouldConnect Then
      ' on se connecte en admin
      If Not gTxMgr.LoginSa Then
        SyvozaMessage.Show(My.Resources.ErreurFataleDeConnexionUtilisateurAdminNonTrouve, My.Resources.TxtConnexion, SyvozaMessageBoxButtons.Ok, MessageBoxIcon.Error)
        Environment.Exit(1)
        Return False
      End If
      Using ctx As New dcCommunDataContext(gDBConfigMgr.cxString)
        ' on lit le nom de magasin
        Dim poste = (From x In ctx.Postes Where (x.id = Me.PosteId)).FirstOrDefault
        If poste Is Nothing Then
          ' The id is cleared but the method still goes on to SaveData and returns True, so
          ' callers detect a deleted workstation through PosteId being 0, not through the return
          ' value.
          Me.PosteId = 0
          SyvozaMessage.Show(My.Resources.LePosteDeTravailEstIntrouvableIlAProbablementEteEffaceParLAdministrateurSelectionnezUnNouveauPoste, My.Resources.TxtAttention, SyvozaMessageBoxButtons.Ok, MessageBoxIcon.Error)
        Else
          posteInfo.m_posteName = poste.description
          gPosteName = posteInfo.m_posteName
          posteInfo.m_distant = poste.distant
          posteInfo.m_options = poste.options
          posteInfo.m_lastExec = poste.lastExecution
          posteInfo.m_isClosed = poste.isClosed
          ' idMag is nullable: the store fields, including the workstation count, are filled only
          ' when the workstation belongs to a store, otherwise posteInfo keeps its previous store
          ' values.
          If poste.idMag IsNot Nothing Then
            posteInfo.m_idMag = poste.idMag.Value
            posteInfo.m_MagName = poste.FournMag.raison_sociale
            posteInfo.m_MagPays = poste.FournMag.pays
            posteInfo.m_FormuleFidelLocal = poste.FournMag.observations
            ' The count includes this workstation itself, so a store with three workstations gives
            ' 3.
            posteInfo.m_nbrCaisses = ( _
              From x In ctx.Postes Where ( _
                x.idMag = poste.idMag)).Count
          End If
          ' The database is written only when the flag changes, so later launches on an already
          ' assigned workstation cause no update.
          If poste.assigned = False Then
            poste.assigned = True
            ctx.SubmitChanges()
          End If
        End If
      End Using
      ' on lit le dernier poste utilisé. Utile uniquement si c'est le lancement sur le premier poste ouvert et si la gestion des caisses est activée
      ' si premier poste lancé après un crash, les infos sont déjà chargées
      If (CType(ConfigurationManager.Read("PosteInfo"), gPosteInfo).m_options And PosteAccess.PeriodeSolde) = 0 AndAlso _
        (posteInfo.m_options And PosteAccess.PeriodeSolde) <> 0 Then
        ' This is set only on the change into the sale period: the configuration saved earlier
        ' lacks the PeriodeSolde bit while the options just read from the database have it.
        PassageSolde = True
      End If
      gPosteMailSender = MailSender
      ' on lit le nom de l'entreprise
      gCompanyName = cMiscOpt.GetOption(cMiscOpt.MiscOpt.Company)
      ' This replaces the MailSender value assigned just above with the Email option.
      gPosteMailSender = cMiscOpt.GetOption(cMiscOpt.MiscOpt.Email)
      gCompanyCode = cMiscOpt.GetOption(cMiscOpt.MiscOpt.CompanyCode)
      ' SaveData runs once every posteInfo field above is set; the branch without a connection
      ' calls ReadData instead of querying the database.
      Me.SaveData()
      ' ferme la connexion admin
      gTxMgr.Disconnect()
    Else
      Me.ReadData()
    End If
    Return True
  End Function
#End Region

#Region "Gestion d'indicateurs"

  Private WithEvents localWorker As New BackgroundWorker
  Public Overrides ReadOnly Property LoginName As String
    Get
      If gDBConfigMgr.AzureDB Then
        ' On Azure the last four characters of the database name come first, e.g. database
        ' "ShopProd" and workstation "Caisse1" give "ProdCaisse1"; a database name shorter than
        ' four characters makes Substring throw.
        Return gDBConfigMgr.database.Substring(gDBConfigMgr.database.Length - 4) & posteInfo.m_posteName
      Else
        Return posteInfo.m_posteName
      End If
    End Get
  End Property

  Public Sub CheckFirstDayLaunch()
    ' The check runs on the worker thread through the DoWork handler; RunWorkerAsync throws if the
    ' worker is still busy from an earlier call.
    localWorker.RunWorkerAsync()
  End Sub

  ''' <summary>
  ''' Only the first run of the day does any work (lastExec empty or dated before today): it updates
  ''' the in-memory date, writes lastExecution to the workstation row, then calls StorePosteCx.
  ''' </summary>
  Private Sub workerGC_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles localWorker.DoWork
    ' est ce qu'on est le premier poste de caisse à lancer syvoza aujourd'hui ?
    If posteInfo.m_lastExec Is Nothing OrElse posteInfo.m_lastExec.Value.Date < Now.Date Then
      ' oui.
      posteInfo.m_lastExec = Now
      Using ctx As New dcCommunDataContext(gDBConfigMgr.cxString)
        ' First throws if no row matches PosteId any more.
        Dim thisPoste = ( _
          From x In ctx.Postes _
          Where x.id = PosteId _
          ).First
        thisPoste.lastExecution = Now
        ctx.SubmitChanges()
      End Using
      cSyvozaConnector.StorePosteCx()
    End If
  End Sub


#End Region
End Class
