''' <summary>
''' Keeps one string-to-integer dictionary shared by all callers; Name returns Nothing for any unit
''' passed to it.
''' </summary>
Public Class NamingContainer
    ''' <summary>
    ''' IDリポジトリ
    ''' </summary>
    Public Shared Repository As New Dictionary(Of String, Integer)

    Public Shared Function Name(unit As Unit) As String
        Return Nothing
    End Function

End Class
