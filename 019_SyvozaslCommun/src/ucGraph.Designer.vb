<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucGraph
    Inherits Syvoza.slCommun.ucBasePanelControl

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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucGraph))
    Me.theChart = New C1.Win.C1Chart.C1Chart
    CType(Me.theChart, System.ComponentModel.ISupportInitialize).BeginInit
    Me.SuspendLayout
    '
    'theChart
    '
    Me.theChart.BackColor = System.Drawing.Color.Snow
    resources.ApplyResources(Me.theChart, "theChart")
    Me.theChart.Name = "theChart"
    Me.theChart.PropBag = resources.GetString("theChart.PropBag")
    '
    'ucGraph
    '
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.theChart)
    Me.Name = "ucGraph"
    CType(Me.theChart, System.ComponentModel.ISupportInitialize).EndInit
    Me.ResumeLayout(false)

End Sub
    Friend WithEvents theChart As C1.Win.C1Chart.C1Chart
End Class
