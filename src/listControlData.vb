Namespace listControlData

    ''' <summary>
    ''' Seotud ComboBoxi element: kuvatav kirjeldus (Desc) ja väärtus (Value).
    ''' </summary>
    Public Class list_Control_Data
        Private kirjeldus As String
        Private väärtus As String

        ''' <summary>
        ''' Both strings are stored exactly as passed, with no check, so Desc and Value may be
        ''' Nothing or empty.
        ''' </summary>
        Public Sub New(ByVal desc As String, ByVal value As String)
            kirjeldus = desc
            väärtus = value
        End Sub

        ''' <summary>
        ''' Desc and Value are read-only and set only by the constructor, so an item never changes
        ''' after creation.
        ''' </summary>
        Public ReadOnly Property Desc() As String
            Get
                Return kirjeldus
            End Get
        End Property

        Public ReadOnly Property Value() As String
            Get
                Return väärtus
            End Get
        End Property
    End Class

End Namespace
