''' <summary>
''' Plain data holder grouping four public string fields, with no behavior or validation.
''' </summary>
Public Class SoftwareWebUpdate
    Public webFileUpdate As String
    Public website As String
    Public webVersion As String
    Public softVersion As String
End Class
