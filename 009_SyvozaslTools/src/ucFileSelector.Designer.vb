<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFileSelector
   Inherits System.Windows.Forms.UserControl

   'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
   <System.Diagnostics.DebuggerNonUserCode()> _
   Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      Try
         If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
         End If
      Finally
         MyBase.Dispose(disposing)
      End Try
   End Sub

   'Requise par le Concepteur Windows Form
   Private components As System.ComponentModel.IContainer

   'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
   'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
   'Ne la modifiez pas à l'aide de l'éditeur de code.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucFileSelector))
      Me.tbFileName = New System.Windows.Forms.TextBox
      Me.lblDesc = New System.Windows.Forms.Label
      Me.btFindFile = New System.Windows.Forms.Button
      Me.TableLayoutPanel = New System.Windows.Forms.TableLayoutPanel
      Me.TableLayoutPanel.SuspendLayout()
      Me.SuspendLayout()
      '
      'tbFileName
      '
      resources.ApplyResources(Me.tbFileName, "tbFileName")
      Me.tbFileName.Name = "tbFileName"
      '
      'lblDesc
      '
      resources.ApplyResources(Me.lblDesc, "lblDesc")
      Me.lblDesc.Name = "lblDesc"
      '
      'btFindFile
      '
      Me.btFindFile.BackgroundImage = My.Resources.Resources.find
      resources.ApplyResources(Me.btFindFile, "btFindFile")
      Me.btFindFile.Name = "btFindFile"
      Me.btFindFile.UseVisualStyleBackColor = True
      '
      'TableLayoutPanel
      '
      resources.ApplyResources(Me.TableLayoutPanel, "TableLayoutPanel")
      Me.TableLayoutPanel.Controls.Add(Me.lblDesc, 0, 0)
      Me.TableLayoutPanel.Controls.Add(Me.tbFileName, 1, 0)
      Me.TableLayoutPanel.Controls.Add(Me.btFindFile, 2, 0)
      Me.TableLayoutPanel.Name = "TableLayoutPanel"
      '
      'ucFileSelector
      '
      resources.ApplyResources(Me, "$this")
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.Controls.Add(Me.TableLayoutPanel)
      Me.MinimumSize = New System.Drawing.Size(350, 22)
      Me.Name = "ucFileSelector"
      Me.TableLayoutPanel.ResumeLayout(False)
      Me.TableLayoutPanel.PerformLayout()
      Me.ResumeLayout(False)

   End Sub
   Friend WithEvents btFindFile As System.Windows.Forms.Button
   Friend WithEvents tbFileName As System.Windows.Forms.TextBox
   Friend WithEvents lblDesc As System.Windows.Forms.Label
   Friend WithEvents TableLayoutPanel As System.Windows.Forms.TableLayoutPanel

End Class
