Imports Syvoza.slStVt

Partial Class ucCTLSeuil
    Inherits ucCTL

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        CType(Me.fgDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvLong, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DSModCTL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvCoul, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvTail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbGros.SuspendLayout()
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1Sizer1.SuspendLayout()
        CType(Me.pbLigneType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fgDetail
        '
        Me.fgDetail.Rows.Count = 10
        Me.fgDetail.Rows.DefaultSize = 18
        Me.fgDetail.Rows.Fixed = 2
        Me.fgDetail.Tree.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        '
        'ucCTLSeuil
        '
        Me.Name = "ucCTLSeuil"
        Me.Controls.SetChildIndex(Me.gbGros, 0)
        CType(Me.fgDetail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvLong, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DSModCTL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvCoul, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvTail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbGros.ResumeLayout(False)
        CType(Me.C1Sizer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1Sizer1.ResumeLayout(False)
        CType(Me.pbLigneType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
