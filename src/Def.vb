Public Class Def

    ''' <summary>
    ''' The stores that take part in the EDI transfers, by store id (idMag).
    ''' </summary>
    Public Shared ILNRef As New Dictionary(Of Integer, magInfo)

    Public Class magInfo
        Public idMag As Integer
        Public ILN As String
        Public username As String
        Public pass As String
    End Class

End Class
