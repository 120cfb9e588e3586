<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDlgParanda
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDlgParanda))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.lblSqna = New System.Windows.Forms.Label
        Me.lblTyypSqnaliik = New System.Windows.Forms.Label
        Me.tbSqna = New System.Windows.Forms.TextBox
        Me.tbTyypSqnaliik = New System.Windows.Forms.TextBox
        Me.chkReeglid = New System.Windows.Forms.CheckBox
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(269, 274)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.06083!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 74.93917!))
        Me.TableLayoutPanel2.Controls.Add(Me.lblSqna, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblTyypSqnaliik, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.tbSqna, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.tbTyypSqnaliik, 1, 1)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(12, 12)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(403, 53)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'lblSqna
        '
        Me.lblSqna.AutoSize = True
        Me.lblSqna.Location = New System.Drawing.Point(3, 0)
        Me.lblSqna.Name = "lblSqna"
        Me.lblSqna.Size = New System.Drawing.Size(54, 13)
        Me.lblSqna.TabIndex = 0
        Me.lblSqna.Text = "Märksõna"
        '
        'lblTyypSqnaliik
        '
        Me.lblTyypSqnaliik.AutoSize = True
        Me.lblTyypSqnaliik.Location = New System.Drawing.Point(3, 26)
        Me.lblTyypSqnaliik.Name = "lblTyypSqnaliik"
        Me.lblTyypSqnaliik.Size = New System.Drawing.Size(75, 13)
        Me.lblTyypSqnaliik.TabIndex = 1
        Me.lblTyypSqnaliik.Text = "Tüüp_Sõnaliik"
        '
        'tbSqna
        '
        Me.tbSqna.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbSqna.Enabled = False
        Me.tbSqna.Location = New System.Drawing.Point(103, 3)
        Me.tbSqna.Name = "tbSqna"
        Me.tbSqna.Size = New System.Drawing.Size(297, 20)
        Me.tbSqna.TabIndex = 3
        '
        'tbTyypSqnaliik
        '
        Me.tbTyypSqnaliik.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbTyypSqnaliik.Location = New System.Drawing.Point(103, 29)
        Me.tbTyypSqnaliik.Name = "tbTyypSqnaliik"
        Me.tbTyypSqnaliik.Size = New System.Drawing.Size(297, 20)
        Me.tbTyypSqnaliik.TabIndex = 4
        '
        'chkReeglid
        '
        Me.chkReeglid.AutoSize = True
        Me.chkReeglid.Location = New System.Drawing.Point(18, 71)
        Me.chkReeglid.Name = "chkReeglid"
        Me.chkReeglid.Size = New System.Drawing.Size(66, 17)
        Me.chkReeglid.TabIndex = 5
        Me.chkReeglid.Text = "+ reeglid"
        Me.chkReeglid.UseVisualStyleBackColor = True
        '
        'frmDlgParanda
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(427, 315)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.chkReeglid)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDlgParanda"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Erandlik märksõna"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSqna As System.Windows.Forms.Label
    Friend WithEvents lblTyypSqnaliik As System.Windows.Forms.Label
    Friend WithEvents tbSqna As System.Windows.Forms.TextBox
    Friend WithEvents tbTyypSqnaliik As System.Windows.Forms.TextBox
    Friend WithEvents chkReeglid As System.Windows.Forms.CheckBox

End Class
