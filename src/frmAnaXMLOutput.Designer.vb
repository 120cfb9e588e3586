<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnaXMLOutput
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAnaXMLOutput))
        Me.tbValue = New System.Windows.Forms.TextBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.ssAnaXMLOutput = New System.Windows.Forms.StatusStrip()
        Me.slInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsAnaXMLOutput = New System.Windows.Forms.ToolStrip()
        Me.lblElemsMenu = New System.Windows.Forms.Label()
        Me.cmsElemsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tt = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkCaseInsensitive = New System.Windows.Forms.CheckBox()
        Me.chkUseSymbols = New System.Windows.Forms.CheckBox()
        Me.btnLisaTingimus = New System.Windows.Forms.Button()
        Me.wb = New System.Windows.Forms.WebBrowser()
        Me.tsWB = New System.Windows.Forms.ToolStrip()
        Me.lblAnaVariants = New System.Windows.Forms.Label()
        Me.tbXPath = New System.Windows.Forms.TextBox()
        Me.btnPuhasta = New System.Windows.Forms.Button()
        Me.cbOutElement = New System.Windows.Forms.ComboBox()
        Me.tsBtnOpenXMLFile = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnPuhasTekst = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnText = New System.Windows.Forms.ToolStripButton()
        Me.tsBtnTextLegend = New System.Windows.Forms.ToolStripButton()
        Me.ssAnaXMLOutput.SuspendLayout()
        Me.tsAnaXMLOutput.SuspendLayout()
        Me.tsWB.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbValue
        '
        Me.tbValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbValue.Location = New System.Drawing.Point(341, 65)
        Me.tbValue.Name = "tbValue"
        Me.tbValue.Size = New System.Drawing.Size(332, 20)
        Me.tbValue.TabIndex = 1
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.Location = New System.Drawing.Point(800, 63)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(75, 23)
        Me.btnSearch.TabIndex = 3
        Me.btnSearch.Text = "Otsi"
        Me.tt.SetToolTip(Me.btnSearch, "Otsi [Enter]")
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'ssAnaXMLOutput
        '
        Me.ssAnaXMLOutput.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slInfo})
        Me.ssAnaXMLOutput.Location = New System.Drawing.Point(0, 552)
        Me.ssAnaXMLOutput.Name = "ssAnaXMLOutput"
        Me.ssAnaXMLOutput.Size = New System.Drawing.Size(887, 22)
        Me.ssAnaXMLOutput.TabIndex = 6
        Me.ssAnaXMLOutput.Text = "StatusStrip1"
        '
        'slInfo
        '
        Me.slInfo.Name = "slInfo"
        Me.slInfo.Size = New System.Drawing.Size(872, 17)
        Me.slInfo.Spring = True
        Me.slInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tsAnaXMLOutput
        '
        Me.tsAnaXMLOutput.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.tsAnaXMLOutput.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsBtnOpenXMLFile})
        Me.tsAnaXMLOutput.Location = New System.Drawing.Point(0, 0)
        Me.tsAnaXMLOutput.Name = "tsAnaXMLOutput"
        Me.tsAnaXMLOutput.Size = New System.Drawing.Size(887, 39)
        Me.tsAnaXMLOutput.TabIndex = 7
        Me.tsAnaXMLOutput.Text = "ToolStrip1"
        '
        'lblElemsMenu
        '
        Me.lblElemsMenu.BackColor = System.Drawing.SystemColors.Info
        Me.lblElemsMenu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblElemsMenu.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(186, Byte))
        Me.lblElemsMenu.ForeColor = System.Drawing.Color.Chocolate
        Me.lblElemsMenu.Location = New System.Drawing.Point(12, 65)
        Me.lblElemsMenu.Name = "lblElemsMenu"
        Me.lblElemsMenu.Size = New System.Drawing.Size(323, 21)
        Me.lblElemsMenu.TabIndex = 8
        '
        'cmsElemsMenu
        '
        Me.cmsElemsMenu.Name = "cmsElemsMenu"
        Me.cmsElemsMenu.Size = New System.Drawing.Size(61, 4)
        '
        'chkCaseInsensitive
        '
        Me.chkCaseInsensitive.AutoSize = True
        Me.chkCaseInsensitive.Checked = True
        Me.chkCaseInsensitive.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCaseInsensitive.Location = New System.Drawing.Point(717, 68)
        Me.chkCaseInsensitive.Name = "chkCaseInsensitive"
        Me.chkCaseInsensitive.Size = New System.Drawing.Size(15, 14)
        Me.chkCaseInsensitive.TabIndex = 17
        Me.tt.SetToolTip(Me.chkCaseInsensitive, "Linnuke: otsing on tõstutundetu")
        Me.chkCaseInsensitive.UseVisualStyleBackColor = True
        '
        'chkUseSymbols
        '
        Me.chkUseSymbols.AutoSize = True
        Me.chkUseSymbols.Location = New System.Drawing.Point(738, 68)
        Me.chkUseSymbols.Name = "chkUseSymbols"
        Me.chkUseSymbols.Size = New System.Drawing.Size(15, 14)
        Me.chkUseSymbols.TabIndex = 18
        Me.tt.SetToolTip(Me.chkUseSymbols, "Linnuke: otsitakse ka märke")
        Me.chkUseSymbols.UseVisualStyleBackColor = True
        '
        'btnLisaTingimus
        '
        Me.btnLisaTingimus.Location = New System.Drawing.Point(679, 63)
        Me.btnLisaTingimus.Name = "btnLisaTingimus"
        Me.btnLisaTingimus.Size = New System.Drawing.Size(32, 23)
        Me.btnLisaTingimus.TabIndex = 20
        Me.btnLisaTingimus.Text = "&+"
        Me.tt.SetToolTip(Me.btnLisaTingimus, "Lisa tingimus [ALT-+]")
        Me.btnLisaTingimus.UseVisualStyleBackColor = True
        Me.btnLisaTingimus.Visible = False
        '
        'wb
        '
        Me.wb.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.wb.Location = New System.Drawing.Point(12, 195)
        Me.wb.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wb.Name = "wb"
        Me.wb.Size = New System.Drawing.Size(863, 354)
        Me.wb.TabIndex = 9
        Me.wb.Url = New System.Uri("", System.UriKind.Relative)
        '
        'tsWB
        '
        Me.tsWB.Dock = System.Windows.Forms.DockStyle.None
        Me.tsWB.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsBtnPuhasTekst, Me.tsBtnText, Me.tsBtnTextLegend})
        Me.tsWB.Location = New System.Drawing.Point(12, 167)
        Me.tsWB.Name = "tsWB"
        Me.tsWB.Size = New System.Drawing.Size(81, 25)
        Me.tsWB.TabIndex = 10
        Me.tsWB.Text = "ToolStrip1"
        '
        'lblAnaVariants
        '
        Me.lblAnaVariants.AutoSize = True
        Me.lblAnaVariants.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(186, Byte))
        Me.lblAnaVariants.Location = New System.Drawing.Point(96, 167)
        Me.lblAnaVariants.Name = "lblAnaVariants"
        Me.lblAnaVariants.Size = New System.Drawing.Size(45, 15)
        Me.lblAnaVariants.TabIndex = 11
        Me.lblAnaVariants.Text = "Label1"
        Me.lblAnaVariants.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'tbXPath
        '
        Me.tbXPath.Location = New System.Drawing.Point(12, 89)
        Me.tbXPath.Multiline = True
        Me.tbXPath.Name = "tbXPath"
        Me.tbXPath.ReadOnly = True
        Me.tbXPath.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbXPath.Size = New System.Drawing.Size(863, 49)
        Me.tbXPath.TabIndex = 15
        '
        'btnPuhasta
        '
        Me.btnPuhasta.Location = New System.Drawing.Point(800, 144)
        Me.btnPuhasta.Name = "btnPuhasta"
        Me.btnPuhasta.Size = New System.Drawing.Size(75, 23)
        Me.btnPuhasta.TabIndex = 16
        Me.btnPuhasta.Text = "&Puhasta [ALT-P]"
        Me.btnPuhasta.UseVisualStyleBackColor = True
        '
        'cbOutElement
        '
        Me.cbOutElement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbOutElement.Enabled = False
        Me.cbOutElement.FormattingEnabled = True
        Me.cbOutElement.Location = New System.Drawing.Point(12, 42)
        Me.cbOutElement.Name = "cbOutElement"
        Me.cbOutElement.Size = New System.Drawing.Size(323, 21)
        Me.cbOutElement.TabIndex = 19
        '
        'tsBtnOpenXMLFile
        '
        Me.tsBtnOpenXMLFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnOpenXMLFile.Image = Global.belviTor.My.Resources.Resources.folderopen
        Me.tsBtnOpenXMLFile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnOpenXMLFile.Name = "tsBtnOpenXMLFile"
        Me.tsBtnOpenXMLFile.Size = New System.Drawing.Size(36, 36)
        Me.tsBtnOpenXMLFile.Text = "ToolStripButton1"
        Me.tsBtnOpenXMLFile.ToolTipText = "Vali XML fail ..."
        '
        'tsBtnPuhasTekst
        '
        Me.tsBtnPuhasTekst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsBtnPuhasTekst.Enabled = False
        Me.tsBtnPuhasTekst.Image = Global.belviTor.My.Resources.Resources.tekst
        Me.tsBtnPuhasTekst.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnPuhasTekst.Name = "tsBtnPuhasTekst"
        Me.tsBtnPuhasTekst.Size = New System.Drawing.Size(23, 22)
        Me.tsBtnPuhasTekst.ToolTipText = "Tekst"
        '
        'tsBtnText
        '
        Me.tsBtnText.Enabled = False
        Me.tsBtnText.Image = Global.belviTor.My.Resources.Resources.tekst_ana
        Me.tsBtnText.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnText.Name = "tsBtnText"
        Me.tsBtnText.Size = New System.Drawing.Size(23, 22)
        Me.tsBtnText.ToolTipText = "Analüüsitud tekst"
        '
        'tsBtnTextLegend
        '
        Me.tsBtnTextLegend.Image = Global.belviTor.My.Resources.Resources.info_32_32bit
        Me.tsBtnTextLegend.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsBtnTextLegend.Name = "tsBtnTextLegend"
        Me.tsBtnTextLegend.Size = New System.Drawing.Size(23, 22)
        Me.tsBtnTextLegend.ToolTipText = "Analüüsitud teksti legend"
        '
        'frmAnaXMLOutput
        '
        Me.AcceptButton = Me.btnSearch
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(887, 574)
        Me.Controls.Add(Me.btnLisaTingimus)
        Me.Controls.Add(Me.cbOutElement)
        Me.Controls.Add(Me.chkUseSymbols)
        Me.Controls.Add(Me.chkCaseInsensitive)
        Me.Controls.Add(Me.btnPuhasta)
        Me.Controls.Add(Me.tbXPath)
        Me.Controls.Add(Me.wb)
        Me.Controls.Add(Me.tsAnaXMLOutput)
        Me.Controls.Add(Me.ssAnaXMLOutput)
        Me.Controls.Add(Me.tsWB)
        Me.Controls.Add(Me.lblElemsMenu)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.tbValue)
        Me.Controls.Add(Me.lblAnaVariants)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmAnaXMLOutput"
        Me.Text = "Analüüsi XML väljund"
        Me.ssAnaXMLOutput.ResumeLayout(False)
        Me.ssAnaXMLOutput.PerformLayout()
        Me.tsAnaXMLOutput.ResumeLayout(False)
        Me.tsAnaXMLOutput.PerformLayout()
        Me.tsWB.ResumeLayout(False)
        Me.tsWB.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tbValue As System.Windows.Forms.TextBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents ssAnaXMLOutput As System.Windows.Forms.StatusStrip
    Friend WithEvents slInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsAnaXMLOutput As System.Windows.Forms.ToolStrip
    Friend WithEvents tsBtnOpenXMLFile As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblElemsMenu As System.Windows.Forms.Label
    Friend WithEvents cmsElemsMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tt As System.Windows.Forms.ToolTip
    Friend WithEvents wb As System.Windows.Forms.WebBrowser
    Friend WithEvents tsWB As System.Windows.Forms.ToolStrip
    Friend WithEvents tsBtnText As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsBtnTextLegend As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblAnaVariants As System.Windows.Forms.Label
    Friend WithEvents tbXPath As System.Windows.Forms.TextBox
    Friend WithEvents btnPuhasta As System.Windows.Forms.Button
    Friend WithEvents chkCaseInsensitive As System.Windows.Forms.CheckBox
    Friend WithEvents chkUseSymbols As System.Windows.Forms.CheckBox
    Friend WithEvents cbOutElement As System.Windows.Forms.ComboBox
    Friend WithEvents btnLisaTingimus As System.Windows.Forms.Button
    Friend WithEvents tsBtnPuhasTekst As System.Windows.Forms.ToolStripButton
End Class
