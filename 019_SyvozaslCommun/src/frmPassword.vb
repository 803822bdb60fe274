Imports slTools.clsTools
Public Class frmPassword
   Private enteringPassword As Boolean
   Private password As String

   Public Sub New()

      ' Cet appel est requis par le concepteur.
      InitializeComponent()

      ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
      ' The splash shows the program that runs (this form is shared by Admin, Detail and Etiq).
      Dim appInfo As New ApplicationServices.AssemblyInfo(If(System.Reflection.Assembly.GetEntryAssembly(), GetType(frmPassword).Assembly))
      ' When the assembly has no Title attribute, the file name of the assembly is shown instead.
      If appInfo.Title <> "" Then
         ApplicationTitle.Text = appInfo.Title
      Else
         ApplicationTitle.Text = System.IO.Path.GetFileNameWithoutExtension(appInfo.AssemblyName)
      End If

      ' The designer text of Version is used as a format string, so it must hold {0}, {1} and {2}
      ' for major, minor and build.
      Me.Version.Text = System.String.Format(Me.Version.Text, appInfo.Version.Major, appInfo.Version.Minor, appInfo.Version.Build)
      Copyright.Text = appInfo.Copyright

      pnlPassword.Visible = False
      lblError.Visible = False
      lblConnecting.Visible = False
      Refresh()
   End Sub

   Public Overloads Sub Show()
      MyBase.Show()
      Refresh()
   End Sub

   Public Sub Connecting(ByVal isConnecting As Boolean)
      lblConnecting.Visible = isConnecting
      Refresh()
   End Sub

   Public Sub Restoring()
      lblConnecting.Text = My.Resources.TxtRestaurationEnCours
      lblConnecting.Visible = True
      Refresh()
   End Sub

   Public Function EnterPassword() As String
      pnlPassword.Visible = True
      tbPassword.Visible = True
      Cursor.Current = Cursors.Default
      Refresh()
      Focus()
      Me.ActiveControl = tbPassword
      tbPassword.Focus()
      enteringPassword = True
      ' Polls every 10 ms and pumps messages so button and key handlers can run and clear the
      ' flag; without DoEvents the form would freeze.
      While enteringPassword
         System.Threading.Thread.Sleep(10)
         Application.DoEvents()
      End While
      Cursor.Current = Cursors.WaitCursor

      pnlPassword.Visible = False
      Refresh()
      Return password
   End Function

   Public Sub WrongPassword()
      lblError.Visible = True
      Refresh()
   End Sub

   Private Sub ValidatePass()
      password = tbPassword.Text
      enteringPassword = False
   End Sub

   Private Sub CancelPass()
      ' Nothing, not an empty string, tells the caller the entry was cancelled, since OK with a
      ' blank box returns "".
      password = Nothing
      enteringPassword = False
   End Sub

   Private Sub btCancelPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancelPass.Click
      CancelPass()
   End Sub

   Private Sub btOKPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOKPass.Click
      ValidatePass()
   End Sub

   Private Sub SplashScreen_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
      If CStr(e.KeyChar) = vbCr Then
         ValidatePass()
         e.Handled = True
      ElseIf e.KeyChar = Chr(Keys.Escape) Then
         CancelPass()
         e.Handled = True
      End If
   End Sub

   Public Sub SetLabel(ByVal lbl As String)
      lblConnecting.Visible = False
      lblConnecting.Text = lbl
      lblConnecting.Visible = True
      Refresh()
   End Sub
End Class
