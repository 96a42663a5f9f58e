''' <summary>
''' Plain data holder pairing a DateTime with a file string, without behavior.
''' </summary>
Public Class SyncRep
    Public SyncDate As DateTime
    Public File As String
End Class
