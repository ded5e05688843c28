''' <summary>
''' Keeps two shared object slots, a range and a selection, visible to all callers.
''' </summary>
Friend Class appExcel
    ''' <summary>
    ''' The p1 argument is ignored, so every key reads and writes one stored value.
    ''' </summary>
    Public Shared Property Range(ByVal p1 As String) As Object
        Get
            Return _range
        End Get
        Set(ByVal Value As Object)
            _range = Value
        End Set
    End Property

    Private Shared _range As Object

    Friend Shared Selection As Object
End Class
