Public Class FrmWeb

    Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    Public Function NavigateTo(ByVal str_url As String) As DialogResult

        ' A malformed address makes System.Uri throw before the page opens.
        Dim u As New System.Uri(str_url)

        WebBrowser1.Url = u

        WebBrowser1.ScriptErrorsSuppressed = False

        NavigateTo = Me.ShowDialog()

        Me.DialogResult = Windows.Forms.DialogResult.OK
        

    End Function


End Class
