''' <summary>
''' Päringu XPath-tingimuse koostamine (frmAnaXMLOutput.btnSearch_Click).
''' </summary>
Module queryFuncs

    ' Otsitava väärtuse kohatäide; kutsuja asendab selle "."-ga.
    Public Const TUUM As String = "{TUUM}"
    ' Kirjavahemärgid, mille translate() väärtusest kustutab (jutumärgid lisab kutsuja ise).
    Public Const symbolid As String = ".,;:!?-()[]{}<>/\«»„“”`´"

    ''' <summary>
    ''' Lisab tekstile lisatavad need teksti tähed, millel on suurtäht, igaüks ühe korra.
    ''' </summary>
    Public Function getTransCase(ByVal tekst As String, ByVal lisatav As String) As String
        For Each täht As Char In tekst
            If Char.IsLetter(täht) AndAlso Char.ToUpper(täht) <> täht AndAlso lisatav.IndexOf(täht) < 0 Then
                lisatav &= täht
            End If
        Next
        Return lisatav
    End Function

    ''' <summary>
    ''' True, kui tekstis on muid märke kui tähed, numbrid ja lubatud märgid.
    ''' </summary>
    Public Function checkForSymbols(ByVal tekst As String, ByVal lubatud As String) As Boolean
        Return removeSymbols(tekst, lubatud) <> tekst
    End Function

    ''' <summary>
    ''' Eemaldab tekstist muud märgid kui tähed, numbrid ja lubatud märgid.
    ''' </summary>
    Public Function removeSymbols(ByVal tekst As String, ByVal lubatud As String) As String
        Dim tulemus As String = String.Empty
        For Each märk As Char In tekst
            If Char.IsLetterOrDigit(märk) OrElse lubatud.IndexOf(märk) > -1 Then tulemus &= märk
        Next
        Return tulemus
    End Function

    ''' <summary>
    ''' Võrdleb avaldist otsitava tekstiga; "*" tähistab suvalist teksti, näiteks "ma*ja" annab
    ''' starts-with(avaldis, 'ma') ja 'ja' lõpus.
    ''' </summary>
    Public Function addFilter(ByVal avaldis As String, ByVal tekst As String) As String
        Dim osad() As String = tekst.Split("*"c)
        If osad.Length = 1 Then Return avaldis & " = '" & tekst & "'"
        Dim tingimused As New List(Of String)
        For i As Integer = 0 To osad.GetUpperBound(0)
            If osad(i).Length = 0 Then Continue For
            If i = 0 Then
                tingimused.Add("starts-with(" & avaldis & ", '" & osad(i) & "')")
            ElseIf i = osad.GetUpperBound(0) Then
                tingimused.Add("substring(" & avaldis & ", string-length(" & avaldis & ") - " & (osad(i).Length - 1) & ") = '" & osad(i) & "'")
            Else
                tingimused.Add("contains(" & avaldis & ", '" & osad(i) & "')")
            End If
        Next
        If tingimused.Count = 0 Then Return "true()"
        Return String.Join(" and ", tingimused.ToArray)
    End Function

End Module
