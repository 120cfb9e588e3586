' Turns a word into a list of its lemma forms for synonym lookup. The word is first cleaned of
' entities and most punctuation, then sent to getAnalüüsVastus, and the reply is read line by
' line. Each line is searched for the "(ID  >", "(SgN  >", "(PlN  >" and "(Sup  >" markers. The
' text after a marker, up to "!", is rewritten for compounds and hyphens and collected. The
' collected forms are de-duplicated and joined with EstonianMorphology.MarkerStart.
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "   Sünonüümid     "
    Private Function getLemmasForSyn(ByVal sõna As String) As String
        Dim sp As Integer
        Dim fstAnalyysiDetailid() As String
        Dim synID As String = String.Empty
        Dim words() As String
        Dim syl As Integer
        Dim sõnaArendatud As String
        Dim tagastus As String

        Dim tüvi As String
        Dim koht As Integer
        Dim plussKoht As Integer

        ' Entities such as "&amp;" are removed first; after the next step strips "&" and ";",
        ' their letters would stay glued to the word.
        sõnaArendatud = System.Text.RegularExpressions.Regex.Replace(sõna, "(&\w+;)", String.Empty)
        ' Only letters, whitespace, apostrophes and hyphens survive, so "kass," becomes "kass".
        sõnaArendatud = System.Text.RegularExpressions.Regex.Replace(sõnaArendatud, "[^'\p{L}\s\-]", String.Empty)
        tagastus = getAnalüüsVastus(sõnaArendatud)
        ' A reply starting with "### " makes the method return an empty string instead of any
        ' lemma.
        If tagastus.StartsWith("### ") Then
            Return String.Empty
        End If
        syl = 0
        sp = -1
        ' The array is sized to the reply's line count, and sp tracks the last filled slot; -1
        ' means nothing has been collected yet.
        words = Split(tagastus, vbCrLf)
        ReDim fstAnalyysiDetailid(words.GetUpperBound(0))
        For x As Integer = 0 To words.GetUpperBound(0)
            tüvi = words(x).Trim()
            ' Once a line starting with "# -" has been seen, syl stays 1 for every later line,
            ' because it is never reset.
            If tüvi.StartsWith("# -") Then
                syl = 1
            End If
            '///// otsime esimest sünonüümi
            koht = tüvi.IndexOf("(ID  >")
            If koht > -1 Then
                ' The offset 6 skips the marker "(ID  >"; the value runs up to the first "!".
                synID = tüvi.Substring(koht + 6)
                synID = synID.Substring(0, synID.IndexOf("!")).Trim()
                'lemma otsimise parandus sidekriipsu juhtudel
                If (syl = 1 Or synID.IndexOf("+") > -1) AndAlso sõnaArendatud = synID.Replace("+", String.Empty) Then
                    plussKoht = synID.LastIndexOf("+")
                    If plussKoht > -1 Then synID = synID.Substring(plussKoht)
                End If
                ' A hyphenated form keeps only the part after its last hyphen, with "+" prefixed:
                ' "raud-tee" becomes "+tee".
                If synID.LastIndexOf("-") > -1 Then
                    synID = "+" & synID.Substring(synID.LastIndexOf("-") + 1).Trim()
                End If
                ' A leading "?" on the analysis line is carried onto the collected form.
                If tüvi.StartsWith("?") Then synID = "?" & synID
                sp += 1
                fstAnalyysiDetailid(sp) = synID
            End If
            ' otsime nimetavat (ainsuse)
            koht = tüvi.IndexOf("(SgN  >")
            If koht > -1 Then
                synID = tüvi.Substring(koht + 7)
                synID = synID.Substring(0, synID.IndexOf("!")).Trim()
                'lemma otsimise parandus sidekriipsu juhtudel
                If syl = 1 AndAlso sõnaArendatud = synID.Replace("+", String.Empty) Then
                    plussKoht = synID.LastIndexOf("+")
                    If plussKoht > -1 Then synID = synID.Substring(plussKoht)
                End If
                If synID.LastIndexOf("-") > -1 Then
                    synID = "+" & synID.Substring(synID.LastIndexOf("-") + 1).Trim()
                End If
                If tüvi.StartsWith("?") Then synID = "?" & synID
                sp += 1
                fstAnalyysiDetailid(sp) = synID
            End If
            ' otsime nimetavat (mitmuse)
            koht = tüvi.IndexOf("(PlN  >")
            If koht > -1 Then
                synID = tüvi.Substring(koht + 7)
                synID = synID.Substring(0, synID.IndexOf("!")).Trim()
                'lemma otsimise parandus sidekriipsu juhtudel
                If syl = 1 Then
                    plussKoht = synID.LastIndexOf("+")
                    If plussKoht > -1 Then synID = synID.Substring(plussKoht)
                End If
                If synID.LastIndexOf("-") > -1 Then
                    synID = "+" & synID.Substring(synID.LastIndexOf("-") + 1).Trim()
                End If
                If tüvi.StartsWith("?") Then synID = "?" & synID
                ' Plural nominatives get a "¡" prefix, so they stay distinct from a singular form
                ' with the same text.
                synID = "¡" & synID
                sp += 1
                fstAnalyysiDetailid(sp) = synID
            End If
            ' Unlike the other three branches, the supine branch has no hyphen rewrite.
            koht = tüvi.IndexOf("(Sup  >")
            If koht > -1 Then
                synID = tüvi.Substring(koht + 7)
                synID = synID.Substring(0, synID.IndexOf("!")).Trim()
                'lemma otsimise parandus sidekriipsu juhtudel
                If syl = 1 Then
                    plussKoht = synID.LastIndexOf("+")
                    If plussKoht > -1 Then synID = synID.Substring(plussKoht)
                End If
                If tüvi.StartsWith("?") Then synID = "?" & synID
                sp += 1
                fstAnalyysiDetailid(sp) = synID
            End If
        Next

        tagastus = EstonianMorphology.MarkerStart
        ' Cuts the array down to the filled slots.
        ReDim Preserve fstAnalyysiDetailid(sp)
        For x As Integer = 0 To fstAnalyysiDetailid.GetUpperBound(0)
            ' Each form is looked up with markers on both sides, so only its first occurrence is
            ' added and the original order is kept.
            If tagastus.IndexOf(EstonianMorphology.MarkerStart & fstAnalyysiDetailid(x) & EstonianMorphology.MarkerStart) < 0 Then tagastus &= fstAnalyysiDetailid(x) & EstonianMorphology.MarkerStart
        Next
        tagastus = tagastus.Substring(1)
        ' If nothing remains, the original word is returned, not the cleaned one.
        If tagastus.Length > 0 Then tagastus = tagastus.Substring(0, tagastus.Length - 1) Else tagastus = sõna
        Return tagastus
    End Function

#End Region
End Class
