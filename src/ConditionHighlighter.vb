Imports System.Xml.XPath
Imports System.Collections
Imports System.Text.RegularExpressions

''' <summary>
''' Wraps the parts of a node's text that match the pattern stored for that node's path in spans
''' with class e0.
''' </summary>
Public Class ConditionHighlighter

    ''' <summary>
    ''' Keys are prefixed paths from dok down, such as "m:dok/m:P". Values are regex patterns.
    ''' </summary>
    Private slTingimused As SortedList

    Public Sub New(ByVal mustrid As SortedList)
        slTingimused = mustrid
    End Sub

    'Nüüdne täpne - kontekstispetsiifiline - funktsioon 
    Public Function v2rviline(ByVal xpn As XPathNavigator) As String
        ' Working on a clone leaves the caller's navigator in place.
        Dim xpn_move As XPathNavigator = xpn.Clone
        Dim sXpath, sName As String
        sXpath = xmlSchemaFuncs.NamespaceManager.LookupPrefix(xpn_move.NamespaceURI) & ":" & xpn_move.Name
        ' The loop climbs at least once, so xpn must lie strictly below an element named dok.
        Do
            xpn_move.MoveToParent()
            sName = xmlSchemaFuncs.NamespaceManager.LookupPrefix(xpn_move.NamespaceURI) & ":" & xpn_move.Name
            sXpath = sName & "/" & sXpath
        Loop Until xpn_move.LocalName = "dok"
        ' An empty pattern ("*", "=NULL" or a "§" predicate) highlights nothing.
        ' The result is written into the page unescaped, so the node text is HTML-encoded and only
        ' the spans are markup.
        If slTingimused.ContainsKey(sXpath) AndAlso CStr(slTingimused(sXpath)).Length > 0 Then
            ' Only capture group 1 is kept inside the span. For example, "(ma)" on "maja"
            ' gives "<span class='e0'>ma</span>ja".
            Dim tulemus As String = String.Empty
            Dim algus As Integer = 0
            For Each vaste As Match In Regex.Matches(xpn.Value, slTingimused(sXpath).ToString)
                tulemus &= System.Net.WebUtility.HtmlEncode(xpn.Value.Substring(algus, vaste.Index - algus)) _
                    & "<span class='e0'>" & System.Net.WebUtility.HtmlEncode(vaste.Groups(1).Value) & "</span>"
                algus = vaste.Index + vaste.Length
            Next
            Return tulemus & System.Net.WebUtility.HtmlEncode(xpn.Value.Substring(algus))
        Else
            Return System.Net.WebUtility.HtmlEncode(xpn.Value)
        End If
    End Function

End Class
