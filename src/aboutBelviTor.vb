''' <summary>
''' Fills the about box from the application's assembly information when the form loads, and shows a
''' fixed set of change notes in a message box when the history button is clicked.
''' </summary>
Public Class aboutBelviTor

    Private Sub aboutBelviTor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "Programmist " & My.Application.Info.Title
        lblTitle.Text = My.Application.Info.Title
        lblVersion.Text = "Versioon " & My.Application.Info.Version.ToString
        lblDescription.Text = My.Application.Info.Description
    End Sub

    ' Muudatused, millest räägivad programmi enda kommentaarid
    Private Sub btnProgramHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProgramHistory.Click
        ' The notes are literal text in this call, joined with vbCrLf, so each note appears on its
        ' own line.
        MsgBox("2.3: tekst loetakse XML-väljundiks tervikuna ja jagatakse lauseteks (ka lühendid nagu ""No."")." & vbCrLf & _
               "2008-10-15: analüüsi XML väljundi elementide menüü hoiab omaduste väärtusi menüüobjektis." & vbCrLf & _
               "Tüübituvastus: parandatud dubleeritud näited, kui sõnal tuvastati mitu lemmat.", _
               MsgBoxStyle.Information, "Programmi ajalugu")
    End Sub

End Class
