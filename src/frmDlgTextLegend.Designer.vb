<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDlgTextLegend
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMitmene = New System.Windows.Forms.Label()
        Me.lblTundmatu = New System.Windows.Forms.Label()
        Me.lblÜhene = New System.Windows.Forms.Label()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblMitmene
        '
        Me.lblMitmene.AutoSize = True
        Me.lblMitmene.ForeColor = System.Drawing.Color.Brown
        Me.lblMitmene.Location = New System.Drawing.Point(12, 12)
        Me.lblMitmene.Name = "lblMitmene"
        Me.lblMitmene.Text = "pruun - mitu analüüsi (variandid näeb hiirega sõnale osutades)"
        '
        'lblTundmatu
        '
        Me.lblTundmatu.AutoSize = True
        Me.lblTundmatu.ForeColor = System.Drawing.Color.Red
        Me.lblTundmatu.Location = New System.Drawing.Point(12, 36)
        Me.lblTundmatu.Name = "lblTundmatu"
        Me.lblTundmatu.Text = "punane - analüüsita (tundmatu) sõna"
        '
        'lblÜhene
        '
        Me.lblÜhene.AutoSize = True
        Me.lblÜhene.ForeColor = System.Drawing.Color.Black
        Me.lblÜhene.Location = New System.Drawing.Point(12, 60)
        Me.lblÜhene.Name = "lblÜhene"
        Me.lblÜhene.Text = "must - üheselt analüüsitud sõna"
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(257, 90)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.Text = "OK"
        '
        'frmDlgTextLegend
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.OK_Button
        Me.ClientSize = New System.Drawing.Size(336, 125)
        Me.Controls.Add(Me.lblMitmene)
        Me.Controls.Add(Me.lblTundmatu)
        Me.Controls.Add(Me.lblÜhene)
        Me.Controls.Add(Me.OK_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDlgTextLegend"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Analüüsitud teksti värvid"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMitmene As System.Windows.Forms.Label
    Friend WithEvents lblTundmatu As System.Windows.Forms.Label
    Friend WithEvents lblÜhene As System.Windows.Forms.Label
    Friend WithEvents OK_Button As System.Windows.Forms.Button

End Class
