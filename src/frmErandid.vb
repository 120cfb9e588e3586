' Shows the word-type exception file "typedet.exc" in a list view, where entries can be added,
' edited, deleted and sorted by any column, and writes it back. On load, each line is split into a
' word, a type and optional extra fields. The pieces are merged per word into the three list
' columns: word, types and a "+" rules marker. Editing goes through frmDlgParanda, and new words
' first pass through KeywordDialog. Saving sorts the rows by word and writes one line per row in a
' form the loader reads back the same way. ListViewItemComparer does the column sorting.
Imports System.IO
Imports System.Collections
Imports System.Text

Public Class frmErandid

    ''' <summary>
    ''' A relative path, so it is resolved against the process's current directory for both reading
    ''' and writing.
    ''' </summary>
    Dim erandiFail As String = "typedet.exc"
    ''' <summary>
    ''' Starts at -1 so the first column click always counts as a new column and sorts ascending.
    ''' </summary>
    Dim lastColClicked As Integer = -1
    ''' <summary>
    ''' Used as a multiplier on comparer results: 1 keeps the order and -1 reverses it.
    ''' </summary>
    Dim sortAscending As Integer = 1

    Private Sub frmErandid_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sqnaSisu As String()
        Dim lvi As ListViewItem
        Dim edasi As String
        Dim erandid As SortedList
        Dim reeglid As SortedList
        Dim lastRead As String
        Dim key As String

        ' The BOM check is on, so a byte-order mark in the file overrides the system default code
        ' page.
        Dim stripsr As New System.IO.StreamReader(erandiFail, Encoding.Default, True)
        ' erandid maps each word to its types as "|type1|type2|", and reeglid only records words
        ' that have rules; SortedList keys are ordered, so the view fills alphabetically by word.
        erandid = New SortedList()
        reeglid = New SortedList()
        While Not stripsr.EndOfStream
            lastRead = stripsr.ReadLine.Trim
            If lastRead.Length > 0 AndAlso Not lastRead.StartsWith(";") Then
                ' Field 0 is the word and field 1 its type; any further field on the line marks
                ' the word as having rules. A line with only the word gives it an empty type.
                sqnaSisu = System.Text.RegularExpressions.Regex.Split(lastRead, "\s+")
                If sqnaSisu.Length = 1 Then sqnaSisu = New String() {sqnaSisu(0), String.Empty}
                If erandid.ContainsKey(sqnaSisu(0)) Then
                    ' Wrapping the type in pipes makes the check match whole types only; lines "x
                    ' A", "x B", "x A" give "|A|B|".
                    If erandid(sqnaSisu(0)).ToString.IndexOf("|" & sqnaSisu(1) & "|") < 0 Then
                        erandid(sqnaSisu(0)) &= sqnaSisu(1) & "|"
                    End If
                Else
                    erandid.Add(sqnaSisu(0), "|" & sqnaSisu(1) & "|")
                End If
                ' The content of extra fields is ignored; one is enough to set the marker, which
                ' is how the " >" written by Save is read back.
                If sqnaSisu.GetLength(0) > 2 Then
                    If Not reeglid.ContainsKey(sqnaSisu(0)) Then
                        reeglid.Add(sqnaSisu(0), "+")
                    End If
                End If
            End If
        End While
        stripsr.Close()

        ' viskan erandinimekirja sisu vaatesse
        lvErandid.BeginUpdate()
        lvErandid.Items.Clear()
        For Each key In erandid.Keys
            lvi = New ListViewItem(key)
            edasi = erandid.Item(key)
            ' Drops the outer pipes: "|A|B|" shows as "A|B", and a word with no type ("||") shows
            ' as empty.
            lvi.SubItems.Add(edasi.Substring(1, edasi.Length - 2))
            If reeglid.ContainsKey(key) Then
                lvi.SubItems.Add("+")
            Else
                lvi.SubItems.Add(String.Empty)
            End If
            lvErandid.Items.Add(lvi)
        Next
        lvErandid.EndUpdate()

        ' Status text reports the file name and the number of distinct words loaded.
        slErandidInfo.Text = "Tüübituvastuse erandid """ & erandiFail _
          & """: " & lvErandid.Items.Count & " erandlikku sõna."

    End Sub

    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        ' Cancel tells the caller that nothing was saved.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim stripsw As New StreamWriter(erandiFail, False, System.Text.Encoding.Default)
        Dim lvi As ListViewItem

        ' Assigning a sorter re-sorts the items by word ascending, so the file is written in word
        ' order whatever column the user sorted by.
        lvErandid.ListViewItemSorter = New ListViewItemComparer(0, 1, "puhasString")
        For Each lvi In lvErandid.Items
            ' Multiple types go out as one field such as "A|B"; on reload that becomes "|A|B|" and
            ' displays unchanged, so the round trip keeps them.
            stripsw.Write("{0} {1}", lvi.SubItems(0).Text, lvi.SubItems(1).Text)
            If lvi.SubItems(2).Text = "+" Then
                stripsw.WriteLine(" >")
            Else
                stripsw.WriteLine()
            End If
        Next
        stripsw.Close()

        slErandidInfo.Text = "Tüübituvastuse erandite """ & erandiFail _
        & """ salvestamine OK."
        ' OK tells the caller that the file was rewritten.
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim lvi As ListViewItem

        ' Acts only when exactly one row is selected, so nothing happens when none or several are
        ' selected.
        If lvErandid.SelectedItems.Count = 1 Then
            lvi = lvErandid.SelectedItems.Item(0)
            lvErandid.Items.Remove(lvi)
        End If
    End Sub

    Private Sub lvErandid_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvErandid.ColumnClick
        ' Clicking the same column again flips the direction, while a different column restarts
        ' ascending.
        If e.Column <> lastColClicked Then
            lastColClicked = e.Column
            sortAscending = 1
        Else
            sortAscending = sortAscending * -1 ' käänan järjekorra vastupidiseks
        End If
        ' Setting a new comparer makes the ListView re-sort immediately.
        lvErandid.ListViewItemSorter = New ListViewItemComparer(e.Column, sortAscending, "puhasString")
    End Sub

    Private Sub lvErandid_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvErandid.DoubleClick
        parandaErand(lvErandid.SelectedItems.Item(0))
    End Sub

    ''' <summary>
    ''' Copies the row into the dialog and writes back only the type and the rules marker on OK; the
    ''' word itself is never changed here.
    ''' </summary>
    Private Sub parandaErand(ByVal lvi As ListViewItem)
        Dim dlg As New frmDlgParanda
        Dim ret As DialogResult

        dlg.propMs = lvi.SubItems(0).Text
        dlg.propErand = lvi.SubItems(1).Text
        dlg.propReeglitega = (lvi.SubItems(2).Text = "+")
        dlg.Text = "Erandlik märksõna"
        ret = dlg.ShowDialog()
        If ret = System.Windows.Forms.DialogResult.OK Then
            lvi.SubItems(1).Text = dlg.propErand
            If dlg.propReeglitega Then
                lvi.SubItems(2).Text = "+"
            Else
                lvi.SubItems(2).Text = String.Empty
            End If
        End If
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim dlg As New KeywordDialog
        Dim ret As DialogResult
        Dim onOlemas As Boolean
        Dim parandatav As ListViewItem
        Dim uusSqna As String

        ret = dlg.ShowDialog
        If ret = System.Windows.Forms.DialogResult.OK Then
            uusSqna = dlg.propMs
            onOlemas = False
            ' Uses an exact, case-sensitive match on the word column, so an existing word is
            ' edited instead of duplicated.
            For Each parandatav In lvErandid.Items
                If parandatav.Text = uusSqna Then
                    parandatav.EnsureVisible()
                    parandatav.Selected = True
                    onOlemas = True
                    parandaErand(lvErandid.SelectedItems.Item(0))
                    Exit For
                End If
            Next
            If Not onOlemas Then
                Dim lvi As ListViewItem
                Dim dlgerand As New frmDlgParanda

                ' A new word starts with no type and no rules, and it is only added if the dialog
                ' returns OK.
                dlgerand.propMs = uusSqna
                dlgerand.propErand = String.Empty
                dlgerand.propReeglitega = False
                dlgerand.Text = "UUS erandlik märksõna"
                ret = dlgerand.ShowDialog()
                If ret = System.Windows.Forms.DialogResult.OK Then
                    lvi = New ListViewItem(uusSqna)
                    lvi.SubItems.Add(dlgerand.propErand)
                    If dlgerand.propReeglitega Then
                        lvi.SubItems.Add("+")
                    Else
                        lvi.SubItems.Add(String.Empty)
                    End If
                    Me.lvErandid.Items.Add(lvi)
                End If
            End If
        End If
    End Sub

    Private Sub btnParanda_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnParanda.Click
        If lvErandid.SelectedItems.Count = 1 Then
            parandaErand(lvErandid.SelectedItems.Item(0))
        End If
    End Sub

End Class

' ---------------------------------------------------------------------------
'   ListViewItemComparer: Realiseerib listviewitemite võrdlejale esitatavad nõuded
' ---------------------------------------------------------------------------
Class ListViewItemComparer
    Implements IComparer

    ''' <summary>
    ''' Index of the subitem compared, with 0 for the word, 1 for the type and 2 for the rules
    ''' marker.
    ''' </summary>
    Private col As Integer = 0
    Private sortAscending As Integer = 1
    Private myType As String = "puhasString"

    Public Sub New()
    End Sub

    Public Sub New(ByVal colNr As Integer, ByVal colSortOrder As Integer, ByVal colType As String)
        col = colNr
        sortAscending = colSortOrder
        myType = colType
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim tulemus As Integer = -1

        ' "puhasString"
        If myType = "puhasString" Then
            ' Apostrophes and backticks are removed before the culture-aware comparison, so "'ab"
            ' sorts as "ab".
            tulemus = String.Compare( _
            CType(x, ListViewItem).SubItems(col).Text.Replace("'", String.Empty).Replace("`", String.Empty), _
            CType(y, ListViewItem).SubItems(col).Text.Replace("'", String.Empty).Replace("`", String.Empty))
        End If

        ' With sortAscending = -1, a result of 1 becomes -1, which reverses the order.
        Return tulemus * sortAscending
    End Function

End Class
