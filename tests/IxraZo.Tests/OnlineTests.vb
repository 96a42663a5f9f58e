Imports System.IO
Imports System.Net

''' <summary>Starts the shop-list server stand-in on port 8765, the program's address, with its own data.</summary>
Public Class ServerFixture
    Implements IDisposable

    ''' <summary>
    ''' A fresh folder that holds every file the server reads or writes.
    ''' </summary>
    Public ReadOnly Data As String = NewFolder()
    Private ReadOnly server As Process

    Public Sub New()
        ' Two accounts, written one per line as name:password.
        File.WriteAllText(Path.Combine(Data, "users.txt"), "alice:s&cret" & vbLf & "bob:pw" & vbLf)
        ' The server executable is expected next to the test assembly.
        Dim exe As String = Path.Combine(Path.GetDirectoryName(GetType(ServerFixture).Assembly.Location), "ShopServer.exe")
        ' The port and the data folder are passed as arguments, and the quotes keep paths with
        ' spaces intact.
        server = Process.Start(New ProcessStartInfo("mono", """" & exe & """ 8765 """ & Data & """") With {.UseShellExecute = False})
        ' Polls the root up to 100 times at 100 ms intervals, which is about ten seconds in all. A
        ' WebException means the server is not listening yet, and the first answer ends the wait.
        For attempt As Integer = 1 To 100
            Try
                Using client As New WebClient
                    client.DownloadString("http://localhost:8765/")
                End Using
                Return
            Catch ex As WebException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Sub

    Public Function UserFolder(ByVal user As String, ByVal part As String) As String
        ' The per-user layout is Data/users/<user>/<part>, and CreateDirectory has no effect when
        ' the folder already exists.
        Dim dir As String = Path.Combine(Data, "users", user, part)
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Waiting for the exit after the kill makes sure the port is free again before another
        ' fixture starts.
        If Not server.HasExited Then server.Kill()
        server.WaitForExit()
    End Sub
End Class

''' <summary>
''' xUnit makes one ServerFixture for all tests in this class, so they share a single server process
''' and data folder.
''' </summary>
Public Class OnlineTests
    Implements IClassFixture(Of ServerFixture)

    Private ReadOnly server As ServerFixture

    Public Sub New(ByVal fixture As ServerFixture)
        server = fixture
    End Sub

    ''' <summary>
    ''' Stores the web user name and the given password under the settings key, where the online
    ''' menus read them.
    ''' </summary>
    Private Shared Sub Account(ByVal password As String)
        GetSetCreateRegistryKeyValue("WebUserName", "alice", REGKEYS.HKCU, SettingsKey, True)
        GetSetCreateRegistryKeyValue("WebPassword", password, REGKEYS.HKCU, SettingsKey, True)
    End Sub

    <Fact>
    Public Sub CheckMessagesCountsTheMailboxAndReportsMissingOrWrongAccounts()
        ResetSettings()
        ' A mailbox message is named timestamp_sender_shop.spdcd, and a minimal shop document is
        ' enough for it to be counted.
        File.WriteAllText(Path.Combine(server.UserFolder("alice", "mailbox"), "20260101000000_bob_Week.spdcd"), "<NewShop />")
        Run({MakeShop(NewFolder())}, Sub(frm)
                                         frm.MnuShoppingList_OnLine_CheckMessages.PerformClick()
                                         ' Without stored credentials, the check stops before
                                         ' contacting the server and turns the header red.
                                         Assert.Equal(Translate("Username or password missing"), Header(frm))
                                         Assert.Equal(Color.Red, DrawingCE.SenseColors.Header)

                                         Account("wrong")
                                         frm.MnuShoppingList_OnLine_CheckMessages.PerformClick()
                                         Assert.Contains("wrong password", Header(frm))
                                         Assert.Equal(Color.Red, DrawingCE.SenseColors.Header)

                                         Account("s&cret")
                                         ' With AskForOnline set, the program first asks before
                                         ' going online (Yes) and then offers to read the messages
                                         ' (No), which gives the two dialogs checked after Run.
                                         GetSetCreateRegistryKeyValue("AskForOnline", True, REGKEYS.HKCU, SettingsKey, True)
                                         Answer("Yes", "No")
                                         frm.MnuShoppingList_OnLine_CheckMessages.PerformClick()
                                         ' The count of 1 matches the single file placed in the
                                         ' mailbox.
                                         Assert.Equal("1" & Translate("message(s) received for") & " alice", Header(frm))
                                     End Sub)
        Assert.Contains(Translate("Cheking online for messages"), Dialogs(0))
        Assert.Contains(Translate("Read messages?"), Dialogs(1))
    End Sub

    <Fact>
    Public Sub SynchroniseUploadsAnOlderWebCopySkipsAnEqualOneAndDownloadsANewerOne()
        ResetSettings()
        Account("s&cret")
        Dim shops As String = server.UserFolder("alice", "shops")
        Run({MakeShop(NewFolder(), "Synced")}, Sub(frm)
                                                   ' The shop is saved first, and the queued "OK"
                                                   ' answers the save notice that Dialogs(0) later
                                                   ' shows.
                                                   frm.MnuShopping_Save.PerformClick()
                                                   Answer("OK")
                                                   ' With no web copy yet, synchronising uploads the
                                                   ' shop and writes its .date file. The same date is
                                                   ' then stored in memory and in the saved file.
                                                   frm.MnuShoppingList_OnLine_Synchronise.PerformClick()
                                                   Dim webDate As DateTime = DateTime.Parse(File.ReadAllText(Path.Combine(shops, "Synced.date")))
                                                   Assert.Equal(webDate, MyShopNew.LastWebSync)
                                                   Assert.Equal(webDate, OpenShop(MyShopNew.FilePath).LastWebSync)
                                                   Assert.Equal("Synced", OpenShop(Path.Combine(shops, "Synced.spdcd")).Name)

                                                   frm.MnuShoppingList_OnLine_Synchronise.PerformClick()
                                                   ' Equal local and web dates need no transfer.
                                                   Assert.Equal(Translate("Synchro not needed"), Header(frm))

                                                   MakeShop(shops, "Synced", False)
                                                   ' A web copy dated far in the future counts as
                                                   ' newer. The two queued Yes replies accept the
                                                   ' download, which replaces the list with the empty
                                                   ' web copy.
                                                   File.WriteAllText(Path.Combine(shops, "Synced.date"), "2099-01-01T00:00:00")
                                                   Answer("Yes", "Yes")
                                                   frm.MnuShoppingList_OnLine_Synchronise.PerformClick()
                                                   Assert.Empty(MyShopNew.Prodlst)
                                                   Assert.True(File.Exists(Path.Combine(Setting("SavePath"), "Synced.spdcd")))

                                                   File.WriteAllText(Path.Combine(shops, "Synced.date"), "unknown")
                                                   frm.MnuShoppingList_OnLine_Synchronise.PerformClick()
                                                   Assert.Equal(Translate("synchronising") & " " & Translate("error"), Header(frm))
                                                   ' An unparseable web date gives an error header and
                                                   ' leaves the .date file untouched.
                                                   Assert.Equal("unknown", File.ReadAllText(Path.Combine(shops, "Synced.date")))
                                               End Sub)
        Assert.Contains("Synced saved", Dialogs(0))
        Assert.Contains(Translate("DownloadWebSyncFile"), Dialogs(1))
    End Sub

    <Fact>
    Public Sub CatalogSendToUserNeedsAnAccount()
        ResetSettings()
        Run({MakeShop(NewFolder())}, Sub(frm)
                                         frm.MnuShopping_SwitchToCatalog.PerformClick()
                                         Popup(frm.MnuProductsCatalog)
                                         ' Without an account, sending a catalog to another user
                                         ' is disabled.
                                         Assert.False(frm.MnuProductsCatalog_onLineSendToUser.Enabled)
                                     End Sub)
    End Sub

    <Fact>
    Public Sub SendToUserLeavesTheShopInTheRecipientsMailbox()
        ResetSettings()
        Account("s&cret")
        Run({MakeShop(NewFolder(), "Party")}, Sub(frm)
                                                  ' AnswerInput supplies the recipient's name to the
                                                  ' input prompt, and the queued "OK" answers the
                                                  ' confirmation that follows.
                                                  AnswerInput("bob")
                                                  Answer("OK")
                                                  frm.MnuShoppingList_OnLine_SendToUser.PerformClick()
                                              End Sub)
        Assert.Contains("Party sent to bob", Dialogs(1))
        ' The recipient is remembered in the "sendToUSer" setting.
        Assert.Equal("bob", Setting("sendToUSer"))
        ' Exactly one mailbox file carries the sender and shop name, and it holds both seeded list
        ' lines.
        Dim message As String = Directory.GetFiles(server.UserFolder("bob", "mailbox"), "*_alice_Party.spdcd").Single
        Assert.Equal(2, OpenShop(message).Prodlst.Count)
    End Sub

    <Fact>
    Public Sub CheckForUpdateDownloadsANewerPackageOrSaysThereIsNone()
        ' The last update check is set 30 days back.
        ResetSettings("LastCheckUpDate", CStr(Date.Today.AddDays(-30)))
        Dim package As String = Path.GetTempPath() & "ixrazo9.9.0.0.cab"
        File.Delete(package)
        Directory.CreateDirectory(Path.Combine(server.Data, "files"))
        ' A three-byte payload lets the test recognise a finished download by its length.
        File.WriteAllBytes(Path.Combine(server.Data, "files", "ixrazo-9.9.cab"), {1, 2, 3})
        Dim version As Action(Of String) = Sub(v) File.WriteAllText(Path.Combine(server.Data, "version.xml"),
            "<SoftwareWebUpdate><webFileUpdate>http://localhost:8765/files/ixrazo-9.9.cab</webFileUpdate><softVersion>" & v & "</softVersion></SoftwareWebUpdate>")
        Run({MakeShop(NewFolder())}, Sub(frm)
                                         version("9.9.0.0")
                                         Answer("Yes")
                                         frm.MnuShoppingList_OnLine_Update.PerformClick()
                                         ' The download finishes after the click returns, so the
                                         ' test waits until the whole file is on disk.
                                         WaitFor(Function() File.Exists(package) AndAlso New FileInfo(package).Length = 3)

                                         version("1.0.0.0")
                                         frm.MnuShoppingList_OnLine_Update.PerformClick()
                                         ' An older version on the server gives the "not
                                         ' available" header, and the check date moves to today.
                                         WaitFor(Function() Header(frm) = Translate("update_not_available"))
                                         Assert.Equal(CStr(Date.Today), Setting("LastCheckUpDate"))
                                     End Sub)
        Assert.Contains(Translate("update_available") & "9.9.0.0", Dialogs(0))
    End Sub

    <Fact>
    Public Sub ViewListsOpensTheWebViewOnTheUsersListsPage()
        ResetSettings()
        Account("s&cret")
        Dim opened As Boolean = False
        Run({MakeShop(NewFolder(), "Weekly")}, Sub(frm)
                                                   frm.MnuShopping_Save.PerformClick()
                                                   Answer("OK")
                                                   ' Saving and synchronising first puts the shop on
                                                   ' the server, so the lists page has something to
                                                   ' show.
                                                   frm.MnuShoppingList_OnLine_Synchronise.PerformClick()
                                                   ' Intercepts the next form shown, records whether it
                                                   ' is a FrmWeb, and closes it so Run can go on.
                                                   AnswerWith(Function(f)
                                                                  opened = TypeOf f Is FrmWeb
                                                                  f.Close()
                                                                  Return True
                                                              End Function)
                                                   frm.MnuShoppingList_OnLine_ViewLists.PerformClick()
                                               End Sub)
        Assert.True(opened)
        Using client As New WebClient
            ' The page address comes from the program's resources, and the password is URL-encoded
            ' in the query so that it reaches the server as a single value.
            Assert.Contains("Weekly", client.DownloadString(Global.IxraZo.My.Resources.WebList & "?user=alice&pwd=s%26cret"))
        End Using
    End Sub

End Class
