''' <summary>
''' Selgitab xsl\anaTekst.xslt värve; OK nupp sulgeb (DialogResult OK).
''' </summary>
Public Class frmDlgTextLegend

End Class
