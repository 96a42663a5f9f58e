Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Security.Cryptography
Imports Microsoft.Win32

''' <summary>
''' Helpers that every form calls: registry settings, translated texts, wait cursor, version and
''' folders, picture paths, full screen, input box, web view, gzip and HTTP transfers.
''' </summary>
Public Module MdlFunctions

    Public Enum REGKEYS
        HKCR
        HKCU
    End Enum

    ''' <summary>
    ''' Looks texts up in the IxraZo.Strings resources of this assembly for the current UI culture;
    ''' Translate is the only reader of it here.
    ''' </summary>
    Private ReadOnly Texts As New Global.System.Resources.ResourceManager("IxraZo.Strings", GetType(MdlFunctions).Assembly)

    ''' <summary>
    ''' Reading returns the stored value, or stores the given one when there is none; writing
    ''' stores the given value. "Default" names the key's default value. Names match whatever
    ''' their case, as in the Windows registry.
    ''' The web password is stored encrypted for the current user; a value stored in clear text
    ''' reads as it is.
    ''' </summary>
    Public Function GetSetCreateRegistryKeyValue(ByVal name As String, ByVal value As Object, ByVal root As REGKEYS, ByVal subkey As String, Optional ByVal write As Boolean = False) As String
        ' Any root other than HKCR opens HKEY_CURRENT_USER.
        Dim hive As RegistryKey = If(root = REGKEYS.HKCR, Registry.ClassesRoot, Registry.CurrentUser)
        ' The registry API names a key's default value with the empty string.
        If name = "Default" Then name = ""
        ' CreateSubKey opens the key writable and creates it when it is absent, so even a plain
        ' read leaves the subkey behind.
        Using key As RegistryKey = hive.CreateSubKey(subkey)
            ' A stored name that matches ignoring case replaces the caller's spelling, so
            ' "webpassword" becomes "WebPassword" and later reads and writes use the spelling
            ' already stored.
            For Each stored As String In key.GetValueNames()
                If String.Compare(stored, name, True) = 0 Then name = stored
            Next
            Dim current As Object = key.GetValue(name)
            ' A read of a value that does not exist yet stores the given value and returns it, so
            ' the argument acts as the default; a Nothing value is stored and returned as "".
            If write OrElse current Is Nothing Then
                Dim text As String = If(CStr(value), "")
                ' The secret is stored as Base64 of DPAPI data bound to the current Windows user,
                ' so another account cannot read it back; the caller still gets the clear text.
                key.SetValue(name, If(IsSecret(name), Protect(text), text))
                Return text
            End If
            ' CStr turns a non-string stored value to text, so a DWORD 1 reads as "1".
            Return If(IsSecret(name), Unprotect(CStr(current)), CStr(current))
        End Using
    End Function

    Private Function IsSecret(ByVal name As String) As Boolean
        Return String.Compare(name, "WebPassword", True) = 0
    End Function

    Private Function Protect(ByVal text As String) As String
        Return Convert.ToBase64String(ProtectedData.Protect(Global.System.Text.Encoding.UTF8.GetBytes(text), Nothing, DataProtectionScope.CurrentUser))
    End Function

    ''' <summary>
    ''' Both failures give back the stored text unchanged: text that is not Base64 raises
    ''' FormatException, and Base64 that is not this user's DPAPI data raises
    ''' CryptographicException. Any other exception reaches the caller.
    ''' </summary>
    Private Function Unprotect(ByVal stored As String) As String
        Try
            Return Global.System.Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(stored), Nothing, DataProtectionScope.CurrentUser))
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is CryptographicException
            Return stored
        End Try
    End Function

    Public Function Translate(ByVal key As String) As String
        Dim text As String = Texts.GetString(key)
        ' A key with no resource text comes back as itself, so a missing "downloading" entry shows
        ' the word downloading.
        If text Is Nothing Then Return key
        Return text
    End Function

    Public Sub Patientez(ByVal busy As Boolean)
        Cursor.Current = If(busy, Cursors.WaitCursor, Cursors.Default)
    End Sub

    Public Function GetVersion() As Version
        Return GetType(MdlFunctions).Assembly.GetName().Version
    End Function

    Public Function GetApplicationDirectory() As String
        ' The folder is taken from the assembly file's location, not from the current directory.
        Return Path.GetDirectoryName(GetType(MdlFunctions).Assembly.Location)
    End Function

    Public Function GetImgSrcPath(ByVal item As Produit) As String
        Return PicturePath(item.ImgSrc)
    End Function

    Public Function GetImgSrcPath(ByVal item As Rayon) As String
        Return PicturePath(item.ImgSrc)
    End Function

    ''' <summary>
    ''' A rooted ImgSrc is used as it is; a bare file name lies in the shop's picture folder.
    ''' </summary>
    Private Function PicturePath(ByVal imgSrc As String) As String
        ' A product or aisle with no picture gives "" instead of the bare picture folder.
        If String.IsNullOrEmpty(imgSrc) Then Return ""
        If Path.IsPathRooted(imgSrc) Then Return imgSrc
        ' A bare name such as "milk.png" becomes BitmapDir\milk.png, taken from the shop loaded at
        ' the time of the call.
        Return Path.Combine(MyShopNew.BitmapDir, imgSrc)
    End Function

    Public Sub ToggleFullScreen(ByVal frm As Form, ByVal fullScreen As Boolean)
        ' Leaving full screen always sets Sizable and Normal, whatever the form's border and state
        ' were before.
        frm.FormBorderStyle = If(fullScreen, FormBorderStyle.None, FormBorderStyle.Sizable)
        frm.WindowState = If(fullScreen, FormWindowState.Maximized, FormWindowState.Normal)
    End Sub

    ''' <summary>
    ''' On OK the typed text comes back in value.
    ''' </summary>
    Public Function InputBox(ByVal prompt As String, ByVal title As String, ByRef value As String) As DialogResult
        Using box As New FrmInputBox
            box.LblTitle.Text = title
            box.LabelMessage.Text = prompt
            box.TextBoxInput.Text = value
            Dim result As DialogResult = box.ShowDialog()
            ' On any result other than OK the caller's value is left as it was.
            If result = DialogResult.OK Then value = box.TextBoxInput.Text
            Return result
        End Using
    End Function

    Public Sub WebDisplay(ByVal url As String)
        ' The form is disposed as soon as NavigateTo returns, so the whole display has to happen
        ' inside that call.
        Using web As New FrmWeb
            web.NavigateTo(url)
        End Using
    End Sub

    Public Sub Compress(ByVal source As String, ByVal destination As String)
        ' Using disposes in reverse order, so the GZipStream closes first and writes its trailer
        ' into output before output closes; without that the archive would be truncated.
        Using input As FileStream = File.OpenRead(source), output As FileStream = File.Create(destination), zip As New GZipStream(output, CompressionMode.Compress)
            input.CopyTo(zip)
        End Using
    End Sub

    Public Sub Uncompress(ByVal source As String, ByVal destination As String)
        ' File.Create overwrites an existing destination.
        Using input As FileStream = File.OpenRead(source), zip As New GZipStream(input, CompressionMode.Decompress), output As FileStream = File.Create(destination)
            zip.CopyTo(output)
        End Using
    End Sub

    ''' <summary>
    ''' HTTP GET into a file. The control, when given, shows the progress or the failure.
    ''' </summary>
    Public Function DownloadFile(ByVal url As String, ByVal destination As String, ByVal ctl As Control) As Boolean
        Try
            Using response As WebResponse = WebRequest.Create(url).GetResponse(), input As Stream = response.GetResponseStream(), output As FileStream = File.Create(destination)
                ' The copy goes through an 8 KB buffer, and total counts bytes.
                Dim buffer(8191) As Byte, total As Long, count As Integer
                Do
                    count = input.Read(buffer, 0, buffer.Length)
                    If count <= 0 Then Exit Do
                    output.Write(buffer, 0, count)
                    total += count
                    If ctl IsNot Nothing Then
                        ' Integer division rounds down, so 20000 bytes show as 19 kB.
                        ctl.Text = Translate("downloading") & " " & (total \ 1024) & " kB"
                        ' Refresh repaints the control at once, since the loop keeps the UI thread
                        ' busy and a normal invalidate would not be handled until it ends.
                        ctl.Refresh()
                    End If
                Loop
            End Using
            Return True
        Catch ex As Exception
            ' Every exception, from the request as well as from the file, ends as False with its
            ' message on the control.
            If ctl IsNot Nothing Then ctl.Text = Translate("downloading_failed") & ": " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Posts the fields and the files as multipart/form-data; the reply's text, or the error's,
    ''' comes back in response.
    ''' </summary>
    Public Function PostFormToRemoteUrl(ByVal url As String, ByVal fields As Specialized.NameValueCollection, ByVal files As String(), ByRef response As String) As Boolean
        ' The boundary contains the current tick count in hex, which keeps it the same for every
        ' part of this one request.
        Dim boundary As String = "----IxraZo" & DateTime.Now.Ticks.ToString("x")
        Try
            Using body As New MemoryStream
                For Each name As String In fields.Keys
                    ' Each field becomes its own part, and its value is written as UTF-8 text.
                    WriteText(body, "--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & name & """" & vbCrLf & vbCrLf & fields(name) & vbCrLf)
                Next
                If files IsNot Nothing Then
                    For Each f As String In files
                        ' Every file goes under the same field name "file", and only its file
                        ' name, without the folder, is sent.
                        WriteText(body, "--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""file""; filename=""" & Path.GetFileName(f) & """" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf)
                        Dim data As Byte() = File.ReadAllBytes(f)
                        body.Write(data, 0, data.Length)
                        WriteText(body, vbCrLf)
                    Next
                End If
                ' The closing boundary ends with "--", which marks the end of the multipart body.
                WriteText(body, "--" & boundary & "--" & vbCrLf)
                Using client As New WebClient
                    client.Headers(HttpRequestHeader.ContentType) = "multipart/form-data; boundary=" & boundary
                    ' The reply bytes are decoded as UTF-8 whatever charset the server declares.
                    response = Text.Encoding.UTF8.GetString(client.UploadData(url, "POST", body.ToArray()))
                End Using
            End Using
            Return True
        Catch ex As WebException When ex.Response IsNot Nothing
            Using reader As New StreamReader(ex.Response.GetResponseStream())
                response = reader.ReadToEnd()
            End Using
            Return False
        Catch ex As Exception
            ' Failures that have no HTTP reply, such as a missing file or a failed connection,
            ' return only the exception message.
            response = ex.Message
            Return False
        End Try
    End Function

    Private Sub WriteText(ByVal stream As Stream, ByVal text As String)
        Dim data As Byte() = Global.System.Text.Encoding.UTF8.GetBytes(text)
        stream.Write(data, 0, data.Length)
    End Sub

End Module
