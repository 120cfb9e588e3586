''' <summary>
''' Edits a word, a type string and a rules flag as a modal dialog. The caller sets the three
''' properties before showing it, Load copies them into the controls, and Activated focuses and
''' selects the type box. OK trims the texts back into the fields, then closes with DialogResult.OK
''' only when the type text is non-empty and has no space; otherwise the dialog stays open without a
''' message.
''' </summary>
Public Class frmDlgParanda

    Private ms, erand As String, reeglitega As Boolean

    Public Property propMs() As String
        Get
            Return ms
        End Get
        Set(ByVal Value As String)
            ms = Value
        End Set
    End Property

    Public Property propErand() As String
        Get
            Return erand
        End Get
        Set(ByVal Value As String)
            erand = Value
        End Set
    End Property

    Public Property propReeglitega() As Boolean
        Get
            Return reeglitega
        End Get
        Set(ByVal Value As Boolean)
            reeglitega = Value
        End Set
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ms = tbSqna.Text.Trim
        erand = tbTyypSqnaliik.Text.Trim
        reeglitega = chkReeglid.Checked

        ' The fields are already overwritten when this check fails, so after a later Cancel the
        ' properties hold the last attempted values rather than the originals.
        If erand.Length = 0 Or erand.IndexOf(" ") > -1 Then
            Exit Sub
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub frmDlgParanda_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Activated runs again whenever the form regains focus, so the selection is re-applied
        ' each time.
        Me.tbTyypSqnaliik.Focus()
        Me.tbTyypSqnaliik.Select(0, tbTyypSqnaliik.Text.Length)

    End Sub

    Private Sub frmDlgParanda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.tbSqna.Text = ms
        Me.tbTyypSqnaliik.Text = erand
        Me.chkReeglid.Checked = reeglitega

    End Sub

End Class
