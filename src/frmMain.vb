' Main window half of a partial form class: it declares the menu items, buttons, check boxes, text
' boxes, list view, dialogs and status strip as WithEvents fields, so handlers in the class can
' attach to them with Handles clauses. It also holds two private fields. The constructor builds
' the control tree, and Dispose releases the shared component container before the base form tears
' itself down.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes each control reachable from other code in the assembly. WithEvents rewires
    ''' Handles-bound handlers whenever a new instance is assigned to the field.
    ''' </summary>
    Friend WithEvents tsmiAva As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiQuit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents radVorminimi As System.Windows.Forms.RadioButton
    Friend WithEvents radSisekood As System.Windows.Forms.RadioButton
    Friend WithEvents grpVkKuju As System.Windows.Forms.GroupBox
    Friend WithEvents pnlAnaValikud As System.Windows.Forms.Panel
    Friend WithEvents chkTuletusega As System.Windows.Forms.CheckBox
    Friend WithEvents txtTulemus As System.Windows.Forms.TextBox
    Friend WithEvents btnTyybid As System.Windows.Forms.Button
    Friend WithEvents btnSyntees As System.Windows.Forms.Button
    Friend WithEvents btnAnalyys As System.Windows.Forms.Button
    Friend WithEvents txtSqnaOld As System.Windows.Forms.TextBox
    Friend WithEvents ssMain As System.Windows.Forms.StatusStrip
    Friend WithEvents slWorking As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsmiTools As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiErandid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiSpikker As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiProgrammist As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents tsmiAnaXMLOutput As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lvTulemus As System.Windows.Forms.ListView
    Friend WithEvents btnBringToFront As System.Windows.Forms.Button
    Friend WithEvents btnVälted As System.Windows.Forms.Button
    Friend WithEvents btnSilbitus As System.Windows.Forms.Button
    Friend WithEvents tsmiDeleteIndexes As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents pnlSisendVäljund As System.Windows.Forms.Panel
    Friend WithEvents chkSisendiMärgid As System.Windows.Forms.CheckBox
    Friend WithEvents chkVäljundiMärgid As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MorfKirjeteLisamineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkMarkSqna As System.Windows.Forms.CheckBox
    Friend WithEvents MorfKirjeteLisamineEXToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SõnaliigidSPToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SõnaliigidToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiPSVMorfo As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Starts as Nothing, so any code that reads it before assigning it must allow for that.
    ''' </summary>
    Private ctlOnFront As String
    ''' <summary>
    ''' Each form instance gets its own two-element array holding the tilde and the question mark.
    ''' </summary>
    Private parTüübiEraldajad As Char() = New Char() {"~"c, "?"c}

    ''' <summary>
    ''' Every WithEvents control field stays Nothing until InitializeComponent runs, so no control
    ''' may be touched before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's Dispose run even if disposing the container
        ' throws.
        Try
            ' When disposing is False the call comes from finalization, so managed objects are
            ' skipped. The container can be Nothing if no component ever needed it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
