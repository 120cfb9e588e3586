Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.radFSkood = New System.Windows.Forms.RadioButton()
        Me.chkSqnastikuga = New System.Windows.Forms.CheckBox()
        Me.chkLiitsqnaga = New System.Windows.Forms.CheckBox()
        Me.radKlaarkood = New System.Windows.Forms.RadioButton()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.tsmiFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiAva = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiQuit = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiTools = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiDeleteIndexes = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsmiAnaXMLOutput = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiErandid = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MorfKirjeteLisamineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MorfKirjeteLisamineEXToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiPSVMorfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.SõnaliigidSPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiSpikker = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiProgrammist = New System.Windows.Forms.ToolStripMenuItem()
        Me.SõnaliigidToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.radVorminimi = New System.Windows.Forms.RadioButton()
        Me.radSisekood = New System.Windows.Forms.RadioButton()
        Me.grpVkKuju = New System.Windows.Forms.GroupBox()
        Me.pnlAnaValikud = New System.Windows.Forms.Panel()
        Me.chkMarkSqna = New System.Windows.Forms.CheckBox()
        Me.chkTuletusega = New System.Windows.Forms.CheckBox()
        Me.txtTulemus = New System.Windows.Forms.TextBox()
        Me.btnTyybid = New System.Windows.Forms.Button()
        Me.btnSyntees = New System.Windows.Forms.Button()
        Me.btnAnalyys = New System.Windows.Forms.Button()
        Me.txtSqnaOld = New System.Windows.Forms.TextBox()
        Me.ssMain = New System.Windows.Forms.StatusStrip()
        Me.slWorking = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.OpenDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveDialog = New System.Windows.Forms.SaveFileDialog()
        Me.lvTulemus = New System.Windows.Forms.ListView()
        Me.btnBringToFront = New System.Windows.Forms.Button()
        Me.btnVälted = New System.Windows.Forms.Button()
        Me.btnSilbitus = New System.Windows.Forms.Button()
        Me.pnlSisendVäljund = New System.Windows.Forms.Panel()
        Me.chkVäljundiMärgid = New System.Windows.Forms.CheckBox()
        Me.chkSisendiMärgid = New System.Windows.Forms.CheckBox()
        Me.MenuStrip1.SuspendLayout()
        Me.grpVkKuju.SuspendLayout()
        Me.pnlAnaValikud.SuspendLayout()
        Me.ssMain.SuspendLayout()
        Me.pnlSisendVäljund.SuspendLayout()
        Me.SuspendLayout()
        '
        'radFSkood
        '
        Me.radFSkood.AutoSize = True
        Me.radFSkood.Location = New System.Drawing.Point(6, 66)
        Me.radFSkood.Name = "radFSkood"
        Me.radFSkood.Size = New System.Drawing.Size(65, 17)
        Me.radFSkood.TabIndex = 3
        Me.radFSkood.TabStop = True
        Me.radFSkood.Text = "FS-kood"
        Me.radFSkood.UseVisualStyleBackColor = True
        '
        'chkSqnastikuga
        '
        Me.chkSqnastikuga.AutoSize = True
        Me.chkSqnastikuga.Location = New System.Drawing.Point(0, 45)
        Me.chkSqnastikuga.Name = "chkSqnastikuga"
        Me.chkSqnastikuga.Size = New System.Drawing.Size(109, 17)
        Me.chkSqnastikuga.TabIndex = 2
        Me.chkSqnastikuga.Text = "koos sõnastikuga"
        Me.chkSqnastikuga.UseVisualStyleBackColor = True
        '
        'chkLiitsqnaga
        '
        Me.chkLiitsqnaga.AutoSize = True
        Me.chkLiitsqnaga.Location = New System.Drawing.Point(0, 24)
        Me.chkLiitsqnaga.Name = "chkLiitsqnaga"
        Me.chkLiitsqnaga.Size = New System.Drawing.Size(133, 17)
        Me.chkLiitsqnaga.TabIndex = 1
        Me.chkLiitsqnaga.Text = "koos liitsõna oletusega"
        Me.chkLiitsqnaga.UseVisualStyleBackColor = True
        '
        'radKlaarkood
        '
        Me.radKlaarkood.AutoSize = True
        Me.radKlaarkood.Location = New System.Drawing.Point(6, 49)
        Me.radKlaarkood.Name = "radKlaarkood"
        Me.radKlaarkood.Size = New System.Drawing.Size(72, 17)
        Me.radKlaarkood.TabIndex = 2
        Me.radKlaarkood.Text = "klaarkood"
        Me.radKlaarkood.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiFile, Me.tsmiTools, Me.ToolStripMenuItem1, Me.tsmiSpikker})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(898, 24)
        Me.MenuStrip1.TabIndex = 9
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'tsmiFile
        '
        Me.tsmiFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiAva, Me.tsmiQuit})
        Me.tsmiFile.Name = "tsmiFile"
        Me.tsmiFile.Size = New System.Drawing.Size(37, 20)
        Me.tsmiFile.Text = "Fail"
        '
        'tsmiAva
        '
        Me.tsmiAva.Name = "tsmiAva"
        Me.tsmiAva.Size = New System.Drawing.Size(110, 22)
        Me.tsmiAva.Text = "Ava"
        '
        'tsmiQuit
        '
        Me.tsmiQuit.Name = "tsmiQuit"
        Me.tsmiQuit.Size = New System.Drawing.Size(110, 22)
        Me.tsmiQuit.Text = "Lõpeta"
        '
        'tsmiTools
        '
        Me.tsmiTools.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiDeleteIndexes, Me.ToolStripSeparator1, Me.tsmiAnaXMLOutput, Me.tsmiErandid})
        Me.tsmiTools.Name = "tsmiTools"
        Me.tsmiTools.Size = New System.Drawing.Size(72, 20)
        Me.tsmiTools.Text = "Tööriistad"
        '
        'tsmiDeleteIndexes
        '
        Me.tsmiDeleteIndexes.Name = "tsmiDeleteIndexes"
        Me.tsmiDeleteIndexes.Size = New System.Drawing.Size(198, 22)
        Me.tsmiDeleteIndexes.Text = "Uuenda indeksid"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(195, 6)
        '
        'tsmiAnaXMLOutput
        '
        Me.tsmiAnaXMLOutput.Name = "tsmiAnaXMLOutput"
        Me.tsmiAnaXMLOutput.Size = New System.Drawing.Size(198, 22)
        Me.tsmiAnaXMLOutput.Text = "Analüüsi XML väljund"
        '
        'tsmiErandid
        '
        Me.tsmiErandid.Enabled = False
        Me.tsmiErandid.Name = "tsmiErandid"
        Me.tsmiErandid.Size = New System.Drawing.Size(198, 22)
        Me.tsmiErandid.Text = "Tüübituvastuse erandid"
        Me.tsmiErandid.Visible = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MorfKirjeteLisamineToolStripMenuItem, Me.MorfKirjeteLisamineEXToolStripMenuItem, Me.tsmiPSVMorfo, Me.SõnaliigidSPToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(48, 20)
        Me.ToolStripMenuItem1.Text = "EELex"
        Me.ToolStripMenuItem1.Visible = False
        '
        'MorfKirjeteLisamineToolStripMenuItem
        '
        Me.MorfKirjeteLisamineToolStripMenuItem.Name = "MorfKirjeteLisamineToolStripMenuItem"
        Me.MorfKirjeteLisamineToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.MorfKirjeteLisamineToolStripMenuItem.Text = "Morf. kirjete lisamine: VSL"
        '
        'MorfKirjeteLisamineEXToolStripMenuItem
        '
        Me.MorfKirjeteLisamineEXToolStripMenuItem.Name = "MorfKirjeteLisamineEXToolStripMenuItem"
        Me.MorfKirjeteLisamineEXToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.MorfKirjeteLisamineEXToolStripMenuItem.Text = "Morf. kirjete lisamine: EX_, EPF"
        '
        'tsmiPSVMorfo
        '
        Me.tsmiPSVMorfo.Name = "tsmiPSVMorfo"
        Me.tsmiPSVMorfo.Size = New System.Drawing.Size(234, 22)
        Me.tsmiPSVMorfo.Text = "Morf. kirjete lisamine: PSV"
        '
        'SõnaliigidSPToolStripMenuItem
        '
        Me.SõnaliigidSPToolStripMenuItem.Name = "SõnaliigidSPToolStripMenuItem"
        Me.SõnaliigidSPToolStripMenuItem.Size = New System.Drawing.Size(234, 22)
        Me.SõnaliigidSPToolStripMenuItem.Text = "Sõnaliigid SP_"
        '
        'tsmiSpikker
        '
        Me.tsmiSpikker.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiProgrammist, Me.SõnaliigidToolStripMenuItem})
        Me.tsmiSpikker.Name = "tsmiSpikker"
        Me.tsmiSpikker.Size = New System.Drawing.Size(57, 20)
        Me.tsmiSpikker.Text = "Spikker"
        '
        'tsmiProgrammist
        '
        Me.tsmiProgrammist.Name = "tsmiProgrammist"
        Me.tsmiProgrammist.Size = New System.Drawing.Size(143, 22)
        Me.tsmiProgrammist.Text = "Programmist"
        '
        'SõnaliigidToolStripMenuItem
        '
        Me.SõnaliigidToolStripMenuItem.Name = "SõnaliigidToolStripMenuItem"
        Me.SõnaliigidToolStripMenuItem.Size = New System.Drawing.Size(143, 22)
        Me.SõnaliigidToolStripMenuItem.Text = "Sõnaliigid"
        '
        'radVorminimi
        '
        Me.radVorminimi.AutoSize = True
        Me.radVorminimi.Checked = True
        Me.radVorminimi.Location = New System.Drawing.Point(6, 32)
        Me.radVorminimi.Name = "radVorminimi"
        Me.radVorminimi.Size = New System.Drawing.Size(82, 17)
        Me.radVorminimi.TabIndex = 1
        Me.radVorminimi.TabStop = True
        Me.radVorminimi.Text = "vormilühend"
        Me.radVorminimi.UseVisualStyleBackColor = True
        '
        'radSisekood
        '
        Me.radSisekood.AutoSize = True
        Me.radSisekood.Location = New System.Drawing.Point(6, 15)
        Me.radSisekood.Name = "radSisekood"
        Me.radSisekood.Size = New System.Drawing.Size(67, 17)
        Me.radSisekood.TabIndex = 0
        Me.radSisekood.TabStop = True
        Me.radSisekood.Text = "sisekood"
        Me.radSisekood.UseVisualStyleBackColor = True
        '
        'grpVkKuju
        '
        Me.grpVkKuju.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpVkKuju.Controls.Add(Me.radFSkood)
        Me.grpVkKuju.Controls.Add(Me.radKlaarkood)
        Me.grpVkKuju.Controls.Add(Me.radVorminimi)
        Me.grpVkKuju.Controls.Add(Me.radSisekood)
        Me.grpVkKuju.Location = New System.Drawing.Point(745, 45)
        Me.grpVkKuju.Name = "grpVkKuju"
        Me.grpVkKuju.Size = New System.Drawing.Size(141, 90)
        Me.grpVkKuju.TabIndex = 16
        Me.grpVkKuju.TabStop = False
        Me.grpVkKuju.Text = "Vormikood väljundis"
        '
        'pnlAnaValikud
        '
        Me.pnlAnaValikud.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlAnaValikud.Controls.Add(Me.chkMarkSqna)
        Me.pnlAnaValikud.Controls.Add(Me.chkSqnastikuga)
        Me.pnlAnaValikud.Controls.Add(Me.chkLiitsqnaga)
        Me.pnlAnaValikud.Controls.Add(Me.chkTuletusega)
        Me.pnlAnaValikud.Location = New System.Drawing.Point(598, 71)
        Me.pnlAnaValikud.Name = "pnlAnaValikud"
        Me.pnlAnaValikud.Size = New System.Drawing.Size(141, 83)
        Me.pnlAnaValikud.TabIndex = 15
        '
        'chkMarkSqna
        '
        Me.chkMarkSqna.AutoSize = True
        Me.chkMarkSqna.Location = New System.Drawing.Point(0, 66)
        Me.chkMarkSqna.Name = "chkMarkSqna"
        Me.chkMarkSqna.Size = New System.Drawing.Size(113, 17)
        Me.chkMarkSqna.TabIndex = 3
        Me.chkMarkSqna.Text = "Märksõna analüüs"
        Me.chkMarkSqna.UseVisualStyleBackColor = True
        '
        'chkTuletusega
        '
        Me.chkTuletusega.AutoSize = True
        Me.chkTuletusega.Location = New System.Drawing.Point(0, 3)
        Me.chkTuletusega.Name = "chkTuletusega"
        Me.chkTuletusega.Size = New System.Drawing.Size(101, 17)
        Me.chkTuletusega.TabIndex = 0
        Me.chkTuletusega.Text = "koos tuletusega"
        Me.chkTuletusega.UseVisualStyleBackColor = True
        '
        'txtTulemus
        '
        Me.txtTulemus.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTulemus.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTulemus.HideSelection = False
        Me.txtTulemus.Location = New System.Drawing.Point(12, 172)
        Me.txtTulemus.Multiline = True
        Me.txtTulemus.Name = "txtTulemus"
        Me.txtTulemus.ReadOnly = True
        Me.txtTulemus.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtTulemus.Size = New System.Drawing.Size(874, 292)
        Me.txtTulemus.TabIndex = 14
        Me.txtTulemus.WordWrap = False
        '
        'btnTyybid
        '
        Me.btnTyybid.Location = New System.Drawing.Point(12, 137)
        Me.btnTyybid.Name = "btnTyybid"
        Me.btnTyybid.Size = New System.Drawing.Size(118, 26)
        Me.btnTyybid.TabIndex = 13
        Me.btnTyybid.Text = "Tüübituvastus"
        Me.btnTyybid.UseVisualStyleBackColor = True
        '
        'btnSyntees
        '
        Me.btnSyntees.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSyntees.Location = New System.Drawing.Point(12, 104)
        Me.btnSyntees.Name = "btnSyntees"
        Me.btnSyntees.Size = New System.Drawing.Size(580, 26)
        Me.btnSyntees.TabIndex = 12
        Me.btnSyntees.Text = "Süntees"
        Me.btnSyntees.UseVisualStyleBackColor = True
        '
        'btnAnalyys
        '
        Me.btnAnalyys.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAnalyys.Location = New System.Drawing.Point(12, 71)
        Me.btnAnalyys.Name = "btnAnalyys"
        Me.btnAnalyys.Size = New System.Drawing.Size(580, 26)
        Me.btnAnalyys.TabIndex = 11
        Me.btnAnalyys.Text = "Analüüs"
        Me.btnAnalyys.UseVisualStyleBackColor = True
        '
        'txtSqnaOld
        '
        Me.txtSqnaOld.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSqnaOld.Location = New System.Drawing.Point(12, 45)
        Me.txtSqnaOld.Name = "txtSqnaOld"
        Me.txtSqnaOld.Size = New System.Drawing.Size(580, 20)
        Me.txtSqnaOld.TabIndex = 10
        '
        'ssMain
        '
        Me.ssMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.slWorking, Me.ProgressBar})
        Me.ssMain.Location = New System.Drawing.Point(0, 467)
        Me.ssMain.Name = "ssMain"
        Me.ssMain.Size = New System.Drawing.Size(898, 22)
        Me.ssMain.TabIndex = 18
        Me.ssMain.Text = "StatusStrip1"
        '
        'slWorking
        '
        Me.slWorking.Name = "slWorking"
        Me.slWorking.Size = New System.Drawing.Size(781, 17)
        Me.slWorking.Spring = True
        Me.slWorking.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ProgressBar
        '
        Me.ProgressBar.Name = "tspb"
        Me.ProgressBar.Size = New System.Drawing.Size(100, 16)
        '
        'OpenDialog
        '
        Me.OpenDialog.RestoreDirectory = True
        Me.OpenDialog.SupportMultiDottedExtensions = True
        Me.OpenDialog.Title = "Vali tekstifail"
        '
        'SaveDialog
        '
        Me.SaveDialog.RestoreDirectory = True
        '
        'lvTulemus
        '
        Me.lvTulemus.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvTulemus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(186, Byte))
        Me.lvTulemus.FullRowSelect = True
        Me.lvTulemus.GridLines = True
        Me.lvTulemus.Location = New System.Drawing.Point(12, 172)
        Me.lvTulemus.MultiSelect = False
        Me.lvTulemus.Name = "lvTulemus"
        Me.lvTulemus.Size = New System.Drawing.Size(874, 292)
        Me.lvTulemus.TabIndex = 19
        Me.lvTulemus.UseCompatibleStateImageBehavior = False
        Me.lvTulemus.View = System.Windows.Forms.View.Details
        '
        'btnBringToFront
        '
        Me.btnBringToFront.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBringToFront.Location = New System.Drawing.Point(517, 137)
        Me.btnBringToFront.Name = "btnBringToFront"
        Me.btnBringToFront.Size = New System.Drawing.Size(75, 26)
        Me.btnBringToFront.TabIndex = 20
        Me.btnBringToFront.Text = "Tekstina"
        Me.btnBringToFront.UseVisualStyleBackColor = True
        '
        'btnVälted
        '
        Me.btnVälted.Location = New System.Drawing.Point(136, 137)
        Me.btnVälted.Name = "btnVälted"
        Me.btnVälted.Size = New System.Drawing.Size(118, 26)
        Me.btnVälted.TabIndex = 21
        Me.btnVälted.Text = "Vältetuvastus"
        Me.btnVälted.UseVisualStyleBackColor = True
        '
        'btnSilbitus
        '
        Me.btnSilbitus.Location = New System.Drawing.Point(260, 137)
        Me.btnSilbitus.Name = "btnSilbitus"
        Me.btnSilbitus.Size = New System.Drawing.Size(118, 26)
        Me.btnSilbitus.TabIndex = 22
        Me.btnSilbitus.Text = "Silbitus"
        Me.btnSilbitus.UseVisualStyleBackColor = True
        '
        'pnlSisendVäljund
        '
        Me.pnlSisendVäljund.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSisendVäljund.Controls.Add(Me.chkVäljundiMärgid)
        Me.pnlSisendVäljund.Location = New System.Drawing.Point(598, 45)
        Me.pnlSisendVäljund.Name = "pnlSisendVäljund"
        Me.pnlSisendVäljund.Size = New System.Drawing.Size(141, 20)
        Me.pnlSisendVäljund.TabIndex = 23
        '
        'chkVäljundiMärgid
        '
        Me.chkVäljundiMärgid.AutoSize = True
        Me.chkVäljundiMärgid.Location = New System.Drawing.Point(0, 2)
        Me.chkVäljundiMärgid.Name = "chkVäljundiMärgid"
        Me.chkVäljundiMärgid.Size = New System.Drawing.Size(133, 17)
        Me.chkVäljundiMärgid.TabIndex = 5
        Me.chkVäljundiMärgid.Text = "välte ja rõhuga väljund"
        Me.chkVäljundiMärgid.UseVisualStyleBackColor = True
        '
        'chkSisendiMärgid
        '
        Me.chkSisendiMärgid.AutoSize = True
        Me.chkSisendiMärgid.Enabled = False
        Me.chkSisendiMärgid.Location = New System.Drawing.Point(751, 137)
        Me.chkSisendiMärgid.Name = "chkSisendiMärgid"
        Me.chkSisendiMärgid.Size = New System.Drawing.Size(129, 17)
        Me.chkSisendiMärgid.TabIndex = 4
        Me.chkSisendiMärgid.Text = "välte ja rõhuga sisend"
        Me.chkSisendiMärgid.UseVisualStyleBackColor = True
        Me.chkSisendiMärgid.Visible = False
        '
        'frmMain
        '
        Me.AcceptButton = Me.btnAnalyys
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(898, 489)
        Me.Controls.Add(Me.pnlSisendVäljund)
        Me.Controls.Add(Me.chkSisendiMärgid)
        Me.Controls.Add(Me.btnSilbitus)
        Me.Controls.Add(Me.btnVälted)
        Me.Controls.Add(Me.btnBringToFront)
        Me.Controls.Add(Me.ssMain)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.grpVkKuju)
        Me.Controls.Add(Me.pnlAnaValikud)
        Me.Controls.Add(Me.btnTyybid)
        Me.Controls.Add(Me.btnSyntees)
        Me.Controls.Add(Me.btnAnalyys)
        Me.Controls.Add(Me.txtSqnaOld)
        Me.Controls.Add(Me.lvTulemus)
        Me.Controls.Add(Me.txtTulemus)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "VELVAREX morfoloogia tarkvara"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.grpVkKuju.ResumeLayout(False)
        Me.grpVkKuju.PerformLayout()
        Me.pnlAnaValikud.ResumeLayout(False)
        Me.pnlAnaValikud.PerformLayout()
        Me.ssMain.ResumeLayout(False)
        Me.ssMain.PerformLayout()
        Me.pnlSisendVäljund.ResumeLayout(False)
        Me.pnlSisendVäljund.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents radFSkood As System.Windows.Forms.RadioButton
    Friend WithEvents chkSqnastikuga As System.Windows.Forms.CheckBox
    Friend WithEvents chkLiitsqnaga As System.Windows.Forms.CheckBox
    Friend WithEvents radKlaarkood As System.Windows.Forms.RadioButton
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents tsmiFile As System.Windows.Forms.ToolStripMenuItem
End Class
