<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucBaseProdFilter
    Inherits System.Windows.Forms.UserControl

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucBaseProdFilter))
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.C1Sizer1 = New C1.Win.C1Sizer.C1Sizer()
        Me.lblDesignWarning = New System.Windows.Forms.Label()
        Me.lblCodeBarre = New System.Windows.Forms.Label()
        Me.tbCodeBarre = New C1.Win.C1Input.C1TextBox()
        Me.gbFiltre = New System.Windows.Forms.GroupBox()
        Me.lblObs = New System.Windows.Forms.Label()
        Me.tbObs = New C1.Win.C1Input.C1TextBox()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.tbCodeBarre, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFiltre.SuspendLayout()
        CType(Me.tbObs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'C1Sizer1
        '
        Me.C1Sizer1.AllowDrop = True
        Me.C1Sizer1.AutoSizeMode = C1.Win.C1Sizer.AutoSizeEnum.None
        Me.C1Sizer1.Controls.Add(Me.lblObs)
        Me.C1Sizer1.Controls.Add(Me.tbObs)
        Me.C1Sizer1.Controls.Add(Me.lblDesignWarning)
        Me.C1Sizer1.Controls.Add(Me.lblCodeBarre)
        Me.C1Sizer1.Controls.Add(Me.tbCodeBarre)
        resources.ApplyResources(Me.C1Sizer1, "C1Sizer1")
        Me.C1Sizer1.GridDefinition = "100:False:False;" & Global.Microsoft.VisualBasic.ChrW(9) & "100:False:False;"
        Me.C1Sizer1.Name = "C1Sizer1"
        Me.C1Sizer1.SplitterWidth = 1
        Me.C1Sizer1.TabStop = False
        '
        'lblDesignWarning
        '
        resources.ApplyResources(Me.lblDesignWarning, "lblDesignWarning")
        Me.lblDesignWarning.Name = "lblDesignWarning"
        '
        'lblCodeBarre
        '
        Me.lblCodeBarre.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblCodeBarre, "lblCodeBarre")
        Me.lblCodeBarre.Name = "lblCodeBarre"
        '
        'tbCodeBarre
        '
        Me.tbCodeBarre.DataType = GetType(Long)
        resources.ApplyResources(Me.tbCodeBarre, "tbCodeBarre")
        Me.tbCodeBarre.ErrorInfo.BeepOnError = CType(resources.GetObject("tbCodeBarre.ErrorInfo.BeepOnError"), Boolean)
        Me.tbCodeBarre.ErrorInfo.ErrorMessage = resources.GetString("tbCodeBarre.ErrorInfo.ErrorMessage")
        Me.tbCodeBarre.ErrorInfo.ErrorMessageCaption = resources.GetString("tbCodeBarre.ErrorInfo.ErrorMessageCaption")
        Me.tbCodeBarre.Name = "tbCodeBarre"
        Me.tbCodeBarre.NumericInputKeys = CType(0, C1.Win.C1Input.NumericInputKeyFlags)
        '
        'gbFiltre
        '
        Me.gbFiltre.Controls.Add(Me.C1Sizer1)
        resources.ApplyResources(Me.gbFiltre, "gbFiltre")
        Me.gbFiltre.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbFiltre.Name = "gbFiltre"
        Me.gbFiltre.TabStop = False
        '
        'lblObs
        '
        Me.lblObs.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.lblObs, "lblObs")
        Me.lblObs.Name = "lblObs"
        '
        'tbObs
        '
        resources.ApplyResources(Me.tbObs, "tbObs")
        Me.tbObs.ErrorInfo.BeepOnError = CType(resources.GetObject("C1TextBox1.ErrorInfo.BeepOnError"), Boolean)
        Me.tbObs.ErrorInfo.ErrorMessage = resources.GetString("C1TextBox1.ErrorInfo.ErrorMessage")
        Me.tbObs.ErrorInfo.ErrorMessageCaption = resources.GetString("C1TextBox1.ErrorInfo.ErrorMessageCaption")
        Me.tbObs.Name = "tbObs"
        Me.tbObs.NumericInputKeys = CType(0, C1.Win.C1Input.NumericInputKeyFlags)
        '
        'ucBaseProdFilter
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gbFiltre)
        Me.Name = "ucBaseProdFilter"
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        Me.C1Sizer1.PerformLayout()
        CType(Me.tbCodeBarre, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFiltre.ResumeLayout(False)
        CType(Me.tbObs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected Friend WithEvents tt As System.Windows.Forms.ToolTip
    Protected Friend WithEvents C1Sizer1 As C1.Win.C1Sizer.C1Sizer
    Protected Friend WithEvents gbFiltre As System.Windows.Forms.GroupBox
    Protected Friend WithEvents lblCodeBarre As System.Windows.Forms.Label
    Protected Friend WithEvents tbCodeBarre As C1.Win.C1Input.C1TextBox
    Protected Friend WithEvents lblDesignWarning As System.Windows.Forms.Label
    Protected Friend WithEvents lblObs As System.Windows.Forms.Label
    Protected Friend WithEvents tbObs As C1.Win.C1Input.C1TextBox
End Class
