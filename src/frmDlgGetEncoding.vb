' Lets the user preview the start of a file in different code pages and pick one. The caller sets
' propFileName before showing the dialog and reads propCPNr after OK. Load binds three code-page
' choices, reads the file head once into a shared byte buffer, and decodes it with the first
' choice. Each later selection change decodes the same buffer again and updates cpNr.
Imports System.Windows.Forms
Imports System.IO
Imports System.Text
Imports belviTor.listControlData

Public Class frmDlgGetEncoding
    ''' <summary>
    ''' The VB upper bound of 10240 gives 10241 elements; the read asks for Length-1, so at most
    ''' 10240 bytes are loaded.
    ''' </summary>
    Dim baidid(10240) As Byte
    ' How many bytes of baidid the file filled; only these are decoded.
    Dim loetud As Integer
    Dim fileName As String
    ''' <summary>
    ''' Code page of the current selection. It is 0 (system default) after Load unless the user
    ''' changes the combo.
    ''' </summary>
    Dim cpNr As Integer

    Public Property propFileName() As String
        Get
            Return fileName
        End Get
        Set(Value As String)
            fileName = Value
        End Set
    End Property

    Public ReadOnly Property propCPNr() As Integer
        Get
            Return cpNr
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub frmDlgGetEncoding_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Vali kodeering: '" & fileName & "'"

        Dim e1 As Encoding
        Dim al_CP As New ArrayList
        Dim o_list_Control_Data As list_Control_Data

        o_list_Control_Data = New list_Control_Data("Windowsis määratud: - (0)", "0")
        al_CP.Add(o_list_Control_Data)
        o_list_Control_Data = New list_Control_Data("UTF-8: - (65001)", "65001")
        al_CP.Add(o_list_Control_Data)
        o_list_Control_Data = New list_Control_Data("Balti: - (1257)", "1257")
        al_CP.Add(o_list_Control_Data)
        ' A selection event raised during this binding runs before the file is read, so it decodes
        ' zero bytes. The decode at the end of Load fills the preview.
        cbEncodings.DataSource = al_CP
        cbEncodings.DisplayMember = "Desc"
        cbEncodings.ValueMember = "Value"
        cbEncodings.SelectedIndex = 0
        Dim text As String
        Dim fs As FileStream
        fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
        ' Read may return fewer bytes than requested for short files. loetud bounds every decode
        ' so stale or zero bytes are never shown.
        loetud = fs.Read(baidid, 0, baidid.Length - 1)
        fs.Close()
        cpNr = Integer.Parse(CType(cbEncodings.SelectedItem, list_Control_Data).Value)
        ' Code page 0 makes GetEncoding return the system's default ANSI encoding.
        e1 = Encoding.GetEncoding(cpNr)
        text = e1.GetString(baidid, 0, loetud)
        tbTekst.Text = text
    End Sub

    Private Sub cbEncodings_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles cbEncodings.SelectedValueChanged
        ' Re-decode the buffered bytes rather than rereading the file, so switching encodings
        ' needs no further file access.
        cpNr = Integer.Parse(CType(cbEncodings.SelectedItem, list_Control_Data).Value)
        Dim e1 As Encoding = Encoding.GetEncoding(cpNr)
        Dim text As String = e1.GetString(baidid, 0, loetud)
        tbTekst.Text = text
    End Sub
End Class
