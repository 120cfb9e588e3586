<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmErandid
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmErandid))
        Me.lvErandid = New System.Windows.Forms.ListView()
        Me.chSqna = New System.Windows.Forms.ColumnHeader()
        Me.chTyypSqnaliik = New System.Windows.Forms.ColumnHeader()
        Me.chReeglid = New System.Windows.Forms.ColumnHeader()
        Me.ssErandid = New System.Windows.Forms.StatusStrip()
        Me.slErandidInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnParanda = New System.Windows.Forms.Button()
        Me.ssErandid.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvErandid
        '
        Me.lvErandid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lvErandid.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chSqna, Me.chTyypSqnaliik, Me.chReeglid})
        Me.lvErandid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(186, Byte))
        Me.lvErandid.FullRowSelect = True
        Me.lvErandid.HideSelection = False
        Me.lvErandid.Location = New System.Drawing.Point(12, 12)
        Me.lvErandid.MultiSelect = False
        Me.lvErandid.Name = "lvErandid"
        Me.lvErandid.Size = New System.Drawing.Size(876, 540)
        Me.lvErandid.TabIndex = 0
        Me.lvErandid.UseCompatibleStateImageBehavior = False
        Me.lvErandid.View = System.Windows.Forms.View.Details
        '
        'chSqna
        '
        Me.chSqna.Text = "Sõna"
        Me.chSqna.Width = 222
        '
        'chTyypSqnaliik
        '
        Me.chTyypSqnaliik.Text = "Tüüp_Sõnaliik"
        Me.chTyypSqnaliik.Width = 160
        '
        'chReeglid
        '
        Me.chReeglid.Text = "+ reeglid"
        Me.chReeglid.Width = 148
        '
        'ssErandid
        '
        Me.ssErandid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slErandidInfo})
        Me.ssErandid.Location = New System.Drawing.Point(0, 594)
        Me.ssErandid.Name = "ssErandid"
        Me.ssErandid.Size = New System.Drawing.Size(981, 22)
        Me.ssErandid.TabIndex = 1
        Me.ssErandid.Text = "StatusStrip1"
        '
        'slErandidInfo
        '
        Me.slErandidInfo.Name = "slErandidInfo"
        Me.slErandidInfo.Size = New System.Drawing.Size(966, 17)
        Me.slErandidInfo.Spring = True
        Me.slErandidInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(732, 559)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "Salvesta"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnQuit
        '
        Me.btnQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnQuit.Location = New System.Drawing.Point(813, 559)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(75, 23)
        Me.btnQuit.TabIndex = 3
        Me.btnQuit.Text = "Välju"
        Me.btnQuit.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(894, 12)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(75, 23)
        Me.btnAdd.TabIndex = 4
        Me.btnAdd.Text = "Lisa"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.Location = New System.Drawing.Point(894, 41)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 5
        Me.btnDelete.Text = "Kustuta"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'btnParanda
        '
        Me.btnParanda.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnParanda.Location = New System.Drawing.Point(894, 70)
        Me.btnParanda.Name = "btnParanda"
        Me.btnParanda.Size = New System.Drawing.Size(75, 23)
        Me.btnParanda.TabIndex = 6
        Me.btnParanda.Text = "Paranda"
        Me.btnParanda.UseVisualStyleBackColor = True
        '
        'frmErandid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnQuit
        Me.ClientSize = New System.Drawing.Size(981, 616)
        Me.Controls.Add(Me.btnParanda)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.ssErandid)
        Me.Controls.Add(Me.lvErandid)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmErandid"
        Me.Text = "Tüübituvastuse erandid"
        Me.ssErandid.ResumeLayout(False)
        Me.ssErandid.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lvErandid As System.Windows.Forms.ListView
    Friend WithEvents chSqna As System.Windows.Forms.ColumnHeader
    Friend WithEvents chTyypSqnaliik As System.Windows.Forms.ColumnHeader
    Friend WithEvents chReeglid As System.Windows.Forms.ColumnHeader
    Friend WithEvents ssErandid As System.Windows.Forms.StatusStrip
    Friend WithEvents slErandidInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnParanda As System.Windows.Forms.Button
End Class
