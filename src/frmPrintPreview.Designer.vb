<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrintPreview
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim objDesignerSettings1 As FastReport.Design.DesignerSettings = New FastReport.Design.DesignerSettings
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrintPreview))
        Dim objDesignerRestrictions1 As FastReport.Design.DesignerRestrictions = New FastReport.Design.DesignerRestrictions
        Dim objEmailSettings1 As FastReport.Export.Email.EmailSettings = New FastReport.Export.Email.EmailSettings
        Dim objPreviewSettings1 As FastReport.PreviewSettings = New FastReport.PreviewSettings
        Dim objReportSettings1 As FastReport.ReportSettings = New FastReport.ReportSettings
        Me.EnvironmentSettings1 = New FastReport.EnvironmentSettings
        Me.RepPreview = New FastReport.Preview.PreviewControl
        Me.SuspendLayout()
        '
        'EnvironmentSettings1
        '
        objDesignerSettings1.ApplicationConnection = Nothing
        objDesignerSettings1.DefaultFont = New System.Drawing.Font("Arial", 10.0!)
        objDesignerSettings1.Icon = CType(resources.GetObject("DesignerSettings1.Icon"), System.Drawing.Icon)
        objDesignerSettings1.Restrictions = objDesignerRestrictions1
        objDesignerSettings1.Text = ""
        Me.EnvironmentSettings1.DesignerSettings = objDesignerSettings1
        objEmailSettings1.Address = ""
        objEmailSettings1.Host = ""
        objEmailSettings1.MessageTemplate = ""
        objEmailSettings1.Name = ""
        objEmailSettings1.Password = ""
        objEmailSettings1.UserName = ""
        Me.EnvironmentSettings1.EmailSettings = objEmailSettings1
        objPreviewSettings1.Icon = CType(resources.GetObject("PreviewSettings1.Icon"), System.Drawing.Icon)
        objPreviewSettings1.Text = ""
        Me.EnvironmentSettings1.PreviewSettings = objPreviewSettings1
        Me.EnvironmentSettings1.ReportSettings = objReportSettings1
        Me.EnvironmentSettings1.UIStyle = FastReport.Utils.UIStyle.Office2007Black
        '
        'RepPreview
        '
        Me.RepPreview.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.RepPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RepPreview.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.RepPreview.Location = New System.Drawing.Point(0, 0)
        Me.RepPreview.Name = "RepPreview"
        Me.RepPreview.PageOffset = New System.Drawing.Point(10, 10)
        Me.RepPreview.Size = New System.Drawing.Size(659, 469)
        Me.RepPreview.TabIndex = 1
        Me.RepPreview.UIStyle = FastReport.Utils.UIStyle.Office2007Black
        '
        'frmPrintPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(659, 469)
        Me.Controls.Add(Me.RepPreview)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmPrintPreview"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EnvironmentSettings1 As FastReport.EnvironmentSettings
    Friend WithEvents RepPreview As FastReport.Preview.PreviewControl
End Class
