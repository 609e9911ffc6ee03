<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.vwrRpt = New DataDynamics.ActiveReports.Viewer
        Me.SuspendLayout()
        '
        'vwrRpt
        '
        Me.vwrRpt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.vwrRpt.Name = "vwrRpt"
        '
        'mFrmRptPrint
        '
        Me.ClientSize = New System.Drawing.Size(860, 700)
        Me.Controls.Add(Me.vwrRpt)
        Me.Name = "mFrmRptPrint"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MT1284 JANBOOK印刷 プレビュー"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents vwrRpt As DataDynamics.ActiveReports.Viewer
End Class
