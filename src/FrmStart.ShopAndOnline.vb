#Const TAKE_SCREENSHOTS = False
Imports StedySoft.SenseSDK
Imports StedySoft.SenseSDK.DrawingCE
Imports StedySoft.SenseSDK.DrawingCE.SenseAPIs
#Region "imports"
Imports System.IO
Imports System.Xml.Serialization
Imports System.Diagnostics.Debug
Imports System.Runtime.InteropServices
Imports System.Media
Imports System.Threading
Imports Microsoft.Win32
#End Region
Partial Public Class FrmStart
    Inherits System.Windows.Forms.Form


#Region "Declarations"

#End Region

#Region "Selection de produits à acheter ou à récupérer du magasin"
    ''' <summary>
    ''' Handles the shopping-list screen's menu commands: filtering, resetting and deleting list
    ''' entries, opening a saved shop through a file browser, quick search, and the online actions
    ''' (message count, synchronisation, sending a list to another user, viewing web lists). All of
    ''' them work on the shared current shop MyShopNew, and any change sets its NeedToSave flag so
    ''' later save checks pick it up. Rows in senseListCtrl carry a ProdList in their Tag, and aisle
    ''' divider rows carry the Rayon object itself, which is how a deleted product's aisle divider
    ''' is found and removed. The online actions read credentials and options from the HKCU
    ''' registry, post to URLs held in resources, and report progress through the header text and
    ''' colour. Before the current shop is replaced, CheckForSaveNeeded runs first, and after an
    ''' upload the returned sync date is stored in LastWebSync before Shop_Save writes the file.
    ''' </summary>
    Private Sub MnuFilter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuShopping_HideBought.Click
        ' Toggles the menu check and the shop's FilteredView together so both always agree, then
        ' redraws the list so bought items are hidden or shown at once; the flag lives on the
        ' shop, so the shop is marked for saving.
        If MnuShopping_HideBought.Checked = False Then
            MnuShopping_HideBought.Checked = True
            MyShopNew.FilteredView = True
        Else
            MnuShopping_HideBought.Checked = False
            MyShopNew.FilteredView = False
        End If
        Show_ShoppingList()
        MyShopNew.NeedToSave = True
    End Sub

    Private Sub MnuShopping_ResetList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuShopping_ResetList.Click

        DeleteList()

    End Sub

    ''' <summary>
    ''' The whole reset happens only if the user confirms; the list rows and Prodlst are both
    ''' cleared, and then recurring products can be put back with their base quantity.
    ''' </summary>
    Private Sub DeleteList()
        Dim res As MsgBoxResult = SenseMessageBox.Show(Translate("reset_list"), Translate("reset"), SenseMessageBoxButtons.YesNo)
        If res = MsgBoxResult.Yes Then
            Me.senseListCtrl.Clear()

            MyShopNew.Prodlst.Clear()
            ' The question about recurring products is asked at most once, at the first product
            ' with Recycle set; Cancel or No stops the loop, so no recurring product at all is
            ' re-added.
            Dim first_time As Boolean = True
            Dim p As Produit, rp As ProdList
            For Each p In MyShopNew.Produits
                If p.Recycle Then
                    If first_time Then
                        res = SenseMessageBox.Show(Translate("recycled_prod"), Translate("recurrent"), SenseMessageBoxButtons.YesNoCancel)
                        If res <> MsgBoxResult.Yes Then
                            Exit For
                        End If
                        first_time = False
                    End If
                    rp = New ProdList
                    With rp
                        .Produit = p
                        ' A re-added entry starts at the product's QuantiteBase rather than at any
                        ' quantity it had before the reset.
                        .Qte = p.QuantiteBase
                        ' The aisle object may be missing after loading, so it is looked up from
                        ' KeyRayon; the grouped display needs Produit.Rayon to place the entry
                        ' under its aisle divider.
                        If p.Rayon Is Nothing Then
                            If (p.KeyRayon > 0) Then
                                p.Rayon = MyShopNew.GetRInColl(p.KeyRayon, MyShopNew, -1, False, Nothing)
                            Else
                                Stop
                            End If
                        End If
                    End With

                    MyShopNew.Prodlst.Add(rp)
                End If
            Next

            'trie float en premier
            MyShopNew.Prodlst.Sort(AddressOf MdlStart.TriDesCourses)

            ' The list is redrawn only after sorting, so the rows appear in the order
            ' TriDesCourses gives.
            Show_ShoppingList()
        End If
        ' NeedToSave is set whether or not the reset was confirmed.
        MyShopNew.NeedToSave = True
    End Sub

    Private Sub MnuDelItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuShopping_Delete.Click
        ' Only rows whose Tag is exactly of type ProdList are deleted; divider rows and an empty
        ' selection leave the list unchanged.
        If CurrentSelectedItem Is Nothing Then Exit Sub
        Dim t As Type = CurrentSelectedItem.Tag.GetType
        If Not (t Is GetType(ProdList)) Then Exit Sub
        Dim prodTodelete As ProdList = CType(CurrentSelectedItem.Tag, ProdList)
        ' The aisle is read before the entry leaves Prodlst, because HideNotNeededAisle needs it
        ' to decide whether the divider still has unbought products.
        Dim rayon As Rayon = prodTodelete.Produit.Rayon
        MyShopNew.Prodlst.Remove(prodTodelete)
        MyShopNew.NeedToSave = True
        Me.senseListCtrl.RemoveItem(CurrentSelectedItem)
        HideNotNeededAisle(rayon)
    End Sub

    ''' <summary>
    ''' Removes the rows queued in ItemsToDelete in one pass, checking each one's aisle so empty
    ''' aisle dividers also go.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        Dim proditem As SensePanelCheckboxItem
        Dim prod As ProdList
        Dim r As Rayon
        For Each proditem In ItemsToDelete
            prod = CType(proditem.Tag, ProdList)
            r = prod.Produit.Rayon
            Me.senseListCtrl.RemoveItem(proditem)
            HideNotNeededAisle(r)
        Next
        ' The queue is cleared after the loop, not inside it, because changing a collection during
        ' For Each throws; disabling the timer makes this a single deferred run per scheduling.
        ItemsToDelete.Clear()
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' Scans Prodlst for any unbought entry whose aisle is the same object (reference test with
    ''' Is); if one exists the divider stays, otherwise the divider row tagged with that Rayon is
    ''' removed.
    ''' </summary>
    Private Sub HideNotNeededAisle(ByVal ra As Rayon)
        'nettoie la liste des rayons vides
        Dim itm As ProdList
        For Each itm In MyShopNew.Prodlst
            If Not itm.isBought Then
                If itm.Produit.Rayon Is ra Then
                    'we found another product not bought from the same rayon. We exit without removing the rayon from the list even if it is empty.
                    Exit Sub
                End If

            End If
        Next
        'remove rayon from the list as no more product for this rayon.
        Dim i As Int16
        ' Exit For after the removal matters: the count and indexes shift once a row is gone, and
        ' only one divider per aisle is expected.
        For i = 0 To Me.senseListCtrl.Count - 1
            Dim r As Object = Me.senseListCtrl.Item(i)
            If r.GetType Is GetType(SensePanelDividerItem) Then
                Dim item As SensePanelDividerItem = CType(r, SensePanelDividerItem)
                If item.Tag Is ra Then
                    Me.senseListCtrl.RemoveItem(item)
                    Exit For
                End If
            End If
        Next
    End Sub
#End Region

#Region "catalog"
    Private Sub MnuItm_Products_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItm_Products.Click, MnuShopping_SwitchToCatalog.Click, MnuShopping_Add.Click
        Show_Catalog()
    End Sub

#End Region

#Region "filebrowser"

    Private Sub MnuItm_Open_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItm_Open.Click, MnuStore_open.Click, MnuShopping_open.Click
        ' Called with True so pending changes to the current shop are dealt with before another
        ' file can replace it.
        CheckForSaveNeeded(True)
        'File browser  
        Menu = Nothing
        FileSelect = New ctlFileSelect
        With Me.FileSelect
            .UseWindowsListView = False
            .FileExt.Add(".spdcd")
            .Parent = Me
            .Dock = DockStyle.Fill
            .BringToFront()
            ' The browser is limited to .spdcd files and opens in the shop's SaveListPath folder.
            .FileOrDirectorySelect = ctlFileSelect.FileOrDirectory.FILE 'pour charger une liste
            .DirectoryName = MyShopNew.SaveListPath
            .Show()
        End With
    End Sub

    Private Sub FileSelect_FileorDirectory_Selected(ByVal FileOrDir As String, ByVal OutType As ctlFileSelect.FileOrDirectory) Handles FileSelect.FileorDirectory_Selected
        ' NONE means the user cancelled; any other result is a chosen file, which is loaded and
        ' shown as the shopping list.
        If OutType <> ctlFileSelect.FileOrDirectory.NONE Then
            'sortie du fichier selectionné & validation
            FileSelect.Hide()
            FileSelect.Close()

            Shop_open(FileOrDir)
            Show_ShoppingList()
        Else
            'sortie cancel
            'retour au shopping list et effacement de l'objet fileselect
            FileSelect.Hide()
            FileSelect.Close()
            ' CATALOG and RAYON both go back to the catalog menu; any other context, such as
            ' SEARCH, falls back to mainMenu1.
            If ListContext = SenseTools.Spdcd_Type_Liste.SHOPPING_LIST Then
                Menu = MainMenuShoppingList
            ElseIf ListContext = SenseTools.Spdcd_Type_Liste.CATALOG Then
                Menu = MainMenuCatalog
            ElseIf ListContext = SenseTools.Spdcd_Type_Liste.RAYON Then
                Menu = MainMenuCatalog
            Else
                Menu = mainMenu1
            End If
        End If
    End Sub
#End Region

#Region "quick search"
    Private Sub MnuSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuProducts_QuickSearch.Click, MnuSearch.Click, MnuShopping_search.Click
        ' With no aisles there is nothing to search, so the user is sent to the catalog and
        ' straight into adding one.
        If MyShopNew.Rayons.Count = 0 Then
            SenseMessageBox.Show(Translate("NothingToSearch"), Translate("Nothing In Shop"), SenseMessageBoxButtons.OK)
            Show_Catalog()
            MnuAdd_Click(Nothing, Nothing)
            Exit Sub
        End If
        ' ListContext and PreviousSelectedItem are reset so other handlers treat the list as
        ' search results and keep no earlier selection.
        ListContext = SenseTools.Spdcd_Type_Liste.SEARCH
        PreviousSelectedItem = Nothing
        With PanelSearchTxtBox
            .Show()
            ' The panel is sized to the text box plus 5 pixels and placed directly under the
            ' header, and the header is then grown by that height so the two don't overlap.
            .Height = senseTextToFind.Height + 5
            .Top = PanelHeader.Top + PanelHeader.Height
            .Left = 0
        End With
        PanelHeader.Height = senseHeaderCtrl.Height + PanelSearchTxtBox.Height
        Menu = MnuQuitSearch
        With Me.senseListCtrl
            .Clear()
            ' SenseColors holds shared colours, so the plum background and black header apply to
            ' the list drawn during the search.
            SenseColors.List_Background = Color.Plum
            SenseColors.Header = Color.Black
            Me.senseHeaderCtrl.Text = Translate("Quick search")
        End With
    End Sub

    ''' <summary>
    ''' Undoes MnuSearch_Click: closes the search, hides the panel, gives the header back its own
    ''' height and restores the main menu before redrawing the shopping list.
    ''' </summary>
    Private Sub MnuQuitQuickSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuQuitQuickSearch.Click
        MdlFind.find_FindClose()
        PanelSearchTxtBox.Hide()
        PanelHeader.Height = senseHeaderCtrl.Height
        Menu = mainMenu1
        Show_ShoppingList()
    End Sub
#End Region

#Region "check web messages"
    Private Sub MainMenu_online_CheckMessage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MainMenu_online_CheckMessage.Click, MnuProductsCatalog_onLine_CheckMessages.Click, MnuShoppingList_OnLine_CheckMessages.Click
        CheckMessages()
    End Sub
    ''' <summary>
    ''' Posts the stored credentials with action count to the mailbox form; a numeric reply is the
    ''' number of waiting messages, and any other reply text is shown to the user.
    ''' </summary>
    Private Sub CheckMessages()
        Dim ask_for_online As String = GetSetCreateRegistryKeyValue("AskForOnline", True, REGKEYS.HKCU, "SoftWare\IxraZo", False)
        ' The registry value comes back as a string and is converted to Boolean by the If test, so
        ' it must hold text such as True or False; when true, the user is asked before going
        ' online.
        If ask_for_online Then
            Dim res As DialogResult = SenseMessageBox.Show(Translate("Cheking online for messages") & "?", Translate("downloading"), SenseMessageBoxButtons.YesNo)
            If res = DialogResult.No Then
                Exit Sub
            End If
        End If

        Dim UserName As String = GetSetCreateRegistryKeyValue("WebUSerName", "", REGKEYS.HKCU, "SoftWare\IxraZo", False)
        Dim Password As String = GetSetCreateRegistryKeyValue("WebPassword", "", REGKEYS.HKCU, "SoftWare\IxraZo", False)

        ' Both credentials must be present; otherwise nothing is sent and the red header reports
        ' the gap.
        If (UserName = "" Or Password = "") Then
            SenseColors.Header = Color.Red
            Me.senseHeaderCtrl.Text = Translate("Username or password missing")
        Else
            SenseColors.Header = Color.Green
            Me.senseHeaderCtrl.Text = Translate("Cheking online for messages...")

            Dim PostUrl As String = My.Resources.webMailboxForm
            Dim ReponseServ As String = ""
            Dim PostVars As New System.Collections.Specialized.NameValueCollection(3)
            PostVars.Add("user", UserName)
            PostVars.Add("pwd", Password)
            PostVars.Add("action", "count")

            If PostFormToRemoteUrl(PostUrl, PostVars, Nothing, ReponseServ) Then
                ' For a reply of "3", CDbl gives 3, the header turns orange with the count and
                ' user name, and the user may open the messages; a reply of "0" shows the
                ' no-message text in black.
                If IsNumeric(ReponseServ) Then
                    If CDbl(ReponseServ) > 0 Then
                        Dim s As String = ReponseServ & Translate("message(s) received for") _
                                          & " " & UserName

                        SenseColors.Header = Color.Orange
                        Me.senseHeaderCtrl.Text = s
                        Dim res As DialogResult = SenseMessageBox.Show(s & "." & Translate("Read messages?"), "MailBox", SenseMessageBoxButtons.YesNo)
                        If res = DialogResult.Yes Then
                            ' The messages open in the external browser at the same form address,
                            ' with action display and both credentials escaped into the query
                            ' string.
                            System.Diagnostics.Process.Start(PostUrl & "?user=" & Uri.EscapeDataString(UserName) & "&pwd=" & Uri.EscapeDataString(Password) & _
                                                             "&action=display", "")
                        End If
                    Else
                        SenseColors.Header = Color.Black
                        Me.senseHeaderCtrl.Text = Translate("no message for") & " " & UserName
                        Exit Sub
                    End If
                Else
                    SenseMessageBox.Show(ReponseServ, "shoplist-server.example", _
                    SenseMessageBoxButtons.OK)
                End If
            Else
                ' On a failed post the header shows whatever text PostFormToRemoteUrl left in
                ' ReponseServ.
                SenseColors.Header = Color.Red
                Me.senseHeaderCtrl.Text = ReponseServ

            End If

        End If

    End Sub

#End Region

    Private Sub senseHeaderCtrl_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles senseHeaderCtrl.TextChanged
        ' Refresh repaints at once, so status text set just before a long network call or
        ' compression is visible while that call still blocks the form.
        Me.senseHeaderCtrl.Refresh()
    End Sub

#Region "Menu online"
    Private Sub MainMenu_online_Update_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MainMenu_online_Update.Click, MnuProductsCatalog_onLine_Update.Click, MnuShoppingList_OnLine_Update.Click
        CheckForUpdate(False)
    End Sub

    Private Sub MainMenu_online_Synchronise_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MainMenu_online_Synchronise.Click, MnuProductsCatalog_onLine_Synchronise.Click, MnuShoppingList_OnLine_Synchronise.Click
        synchronise()
    End Sub

    ''' <summary>
    ''' Compares the web copy's sync date with the shop's LastWebSync: equal means nothing to do,
    ''' newer on the web offers a download and open, and older on the web uploads the local file.
    ''' </summary>
    Private Sub synchronise()
        Dim ask_for_online As String = GetSetCreateRegistryKeyValue("AskForOnline", True, REGKEYS.HKCU, "SoftWare\IxraZo", False)
        If ask_for_online Then
            Dim res As DialogResult = SenseMessageBox.Show(Translate("check synchro online"), Translate("synchronising"), SenseMessageBoxButtons.YesNo)
            If res = DialogResult.No Then
                Exit Sub
            End If
        End If

        Dim ws As SyncRep = WebSyncDate()
        If ws Is Nothing Then Exit Sub
        ' DateTime.CompareTo returns a negative value, zero or a positive value, which fits in
        ' Int16 and selects one of the three cases below.
        Dim comparValue As Int16 = ws.SyncDate.CompareTo(MyShopNew.LastWebSync)
        'comparValue below 0 means that the web file is older than the current web sync. So we upload the newest one.
        'comparValue 0 means that both the web file and web sync are the same, so we do nothing
        'comparValue above 0 means that the web file is newer than the current web sync
        Select Case comparValue
            Case 0
                SenseColors.Header = Color.Black
                Me.senseHeaderCtrl.Text = Translate("Synchro not needed")
            Case Is > 0
                SenseColors.Header = Color.Green
                Me.senseHeaderCtrl.Text = Translate("Web file is newer")
                Dim res As DialogResult = SenseMessageBox.Show(Translate("DownloadWebSyncFile"), Translate("downloading"), SenseMessageBoxButtons.YesNo)
                If res = DialogResult.No Then Exit Sub
                ' Only the text after the last slash is kept: for "lists/a.spdcd", LastIndexOf
                ' gives 5, so the name starts at 6 and is "a.spdcd"; with no slash, -1 + 1 gives 0
                ' and the whole string is used.
                Dim startFileName As Int16 = ws.File.LastIndexOf("/") + 1
                Dim localFileName As String = Path.GetFileName(ws.File.Substring(startFileName))
                ' An empty name, "." or ".." would make the destination the save folder itself or
                ' its parent, so the download is refused.
                If localFileName = "" Or localFileName = "." Or localFileName = ".." Then
                    SenseColors.Header = Color.Red
                    Me.senseHeaderCtrl.Text = Translate("synchronising") & " " & Translate("error")
                    Exit Sub
                End If
                Dim DestinationFile As String = _
                    GetSetCreateRegistryKeyValue("SavePath", "", REGKEYS.HKCU, "SoftWare\IxraZo", False) _
                    & "\" & localFileName
                Dim url As String = My.Resources.webAsp & "/DownloadSpdcd.aspx?file=session&file2dnl=" & _
                ws.File & "&user=" & Uri.EscapeDataString(GetSetCreateRegistryKeyValue("WebUSerName", "", REGKEYS.HKCU, "SoftWare\IxraZo", False)) & _
                "&pwd=" & Uri.EscapeDataString(GetSetCreateRegistryKeyValue("WebPassword", "", REGKEYS.HKCU, "SoftWare\IxraZo", False))
                ' The shop is offered for opening only after the download succeeded; a failed
                ' download ends here and no file is opened.
                If Not DownloadFile(url, DestinationFile, Me.senseHeaderCtrl) Then
                    Exit Sub
                Else
                    res = SenseMessageBox.Show(Translate("OpenWebSyncFile"), Translate("opening"), SenseMessageBoxButtons.YesNo)
                    If res = DialogResult.Yes Then
                        Shop_open(DestinationFile)
                    End If
                End If


            Case Is < 0
                SenseColors.Header = Color.Orange
                Me.senseHeaderCtrl.Text = Translate("Web file is older, synchronising...")
                ' LastWebSync is changed and saved only when the upload succeeds, so a failed
                ' upload leaves the next comparison unchanged.
                If Shop_Upload(ws.SyncDate, Nothing) Then
                    MyShopNew.LastWebSync = ws.SyncDate
                    Shop_Save()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Downloads the server's sync record for this user and shop name into a temp file,
    ''' deserializes it as a SyncRep, and deletes the file.
    ''' </summary>
    Private Function WebSyncDate() As SyncRep
        Try
            SenseColors.Header = Color.Green
            Me.senseHeaderCtrl.Text = Translate("synchronising")
            Dim WebSavedFile As String = Path.GetTempPath & "spdcd_sync"
            Dim IsDownloaded As Boolean = DownloadFile(My.Resources.WebCheckSync & "?user=" & Uri.EscapeDataString(GetSetCreateRegistryKeyValue("WebUSerName", "", REGKEYS.HKCU, "SoftWare\IxraZo", False)) & _
                                                       "&name=" & Uri.EscapeDataString(MyShopNew.Name), WebSavedFile, Nothing)
            Dim ws As New SyncRep
            ' If the file can't be opened or its XML doesn't match SyncRep, the exception goes to
            ' the Catch below.
            Using xmllector As System.IO.StreamReader = System.IO.File.OpenText(WebSavedFile)
                Dim dteSerializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(SyncRep))
                ws = CType(dteSerializer.Deserialize(xmllector), SyncRep)
            End Using
            File.Delete(WebSavedFile)
            Return ws
        Catch ex As Exception
            SenseColors.Header = Color.Red
            Me.senseHeaderCtrl.Text = Translate("synchronising") & " " & Translate("error")
            ' Nothing stops synchronise, which would otherwise upload over the web copy.
            Return Nothing

        End Try
    End Function

    Private Sub MainMenu_online_SendToUser_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MainMenu_online_SendToUser.Click, MnuProductsCatalog_onLineSendToUser.Click, MnuShoppingList_OnLine_SendToUser.Click
        SendToUser()
    End Sub

    ''' <summary>
    ''' The last recipient is read from the registry as the default for the prompt and written back
    ''' after an OK, so the next send offers the same name.
    ''' </summary>
    Private Sub SendToUser()
        Dim destinataire As String = GetSetCreateRegistryKeyValue("sendToUSer", "", REGKEYS.HKCU, "SoftWare\IxraZo", False)

        Dim rep As DialogResult = InputBox(Translate("sendToUSerText"), Translate("sendToUser"), destinataire)
        Me.Activate()
        Dim dt As DateTime
        If rep = DialogResult.OK Then
            ' CheckForSaveNeeded(False) must succeed first, because the upload sends the file on
            ' disk, not the shop in memory.
            If Not CheckForSaveNeeded(False) Then
                Exit Sub
            End If
            ' dt keeps its default value unless the server reply carries a LastUpdate tag, and
            ' only then is a real date stored as LastWebSync before saving.
            If Shop_Upload(dt, destinataire) Then
                MyShopNew.LastWebSync = dt
                Shop_Save()
            End If
            GetSetCreateRegistryKeyValue("sendToUSer", destinataire, REGKEYS.HKCU, "SoftWare\IxraZo", True)
        ElseIf rep = DialogResult.Cancel Then
            Exit Sub
        End If
    End Sub

    Private Sub MainMenu_online_ViewListes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MainMenu_online_ViewListes.Click, MnuProductsCatalog_onLine_ViewLists.Click, MnuShoppingList_OnLine_ViewLists.Click
        Dim UserName As String = GetSetCreateRegistryKeyValue("WebUSerName", "", REGKEYS.HKCU, "SoftWare\IxraZo", False)
        Dim Password As String = GetSetCreateRegistryKeyValue("WebPassword", "", REGKEYS.HKCU, "SoftWare\IxraZo", False)
        If (UserName = "" Or Password = "") Then
            SenseColors.Header = Color.Red
            Me.senseHeaderCtrl.Text = Translate("Username or password missing")
        Else
            ' Both credentials are escaped into the query string before WebDisplay opens the list
            ' page.
            WebDisplay(My.Resources.WebList & "?user=" & Uri.EscapeDataString(UserName) & "&pwd=" & Uri.EscapeDataString(Password))
        End If
    End Sub

#End Region
#Region "new_ShoppingList"
    Private Sub MnuItm_NewShop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuItm_NewShop.Click, MnuStore_New.Click, MnuShopping_new.Click
        Shop_New()
    End Sub
#End Region

#Region "upload file for a specific user"

    ''' <summary>
    ''' Uploads the shop file, or a compressed copy, with the stored credentials and an optional
    ''' recipient; on success it parses the server's "[LastUpdate=...]" reply into LastWebSync.
    ''' Without credentials it reaches End Function and returns the default False.
    ''' </summary>
    Private Function Shop_Upload(ByRef LastWebSync As DateTime _
                                 , Optional ByVal Destinataire As String = Nothing) As Boolean
        Dim UserName As String = GetSetCreateRegistryKeyValue("WebUSerName", "", REGKEYS.HKCU, "SoftWare\IxraZo", False)
        Dim Password As String = GetSetCreateRegistryKeyValue("WebPassword", "", REGKEYS.HKCU, "SoftWare\IxraZo", False)

        If UserName <> "" And Password <> "" Then
            Dim NumberOfVariables As Int16
            If Destinataire Is Nothing Then
                NumberOfVariables = 2
            Else
                NumberOfVariables = 4
            End If
            Dim PostVars As New System.Collections.Specialized.NameValueCollection(NumberOfVariables)
            PostVars.Add("HidUserName", UserName)
            PostVars.Add("HidPAssword", Password)
            If Not Destinataire Is Nothing Then
                PostVars.Add("destinataire", Destinataire)
            End If
            Dim source As New System.IO.DirectoryInfo(MyShopNew.FilePath)
            Dim files As String()
            Dim DestinationFile As String = System.IO.Path.GetTempPath & "\" & MyShopNew.Name & ".gz"
            ' With compression on, a .gz copy is made in the temp folder and sent in place of the
            ' file, and the compress field tells the server which form it receives.
            If CBool(GetSetCreateRegistryKeyValue("compressData", True, REGKEYS.HKCU, "SoftWare\IxraZo", False)) Then
                SenseColors.Header = Color.Green
                Me.senseHeaderCtrl.Text = Translate("compressing")
                Compress(MyShopNew.FilePath, DestinationFile)
                PostVars.Add("compress", True)
                files = New String() {DestinationFile}
            Else
                PostVars.Add("compress", False)
                files = New String() {MyShopNew.FilePath}
            End If
            Dim ReponseServ As String = ""
            SenseColors.Header = Color.Green
            Me.senseHeaderCtrl.Text = Translate("Upload_in_progress")
            ' The post result decides the header colour and the return value; ReponseServ is shown
            ' to the user below whether or not the post worked.
            Dim success As Boolean = PostFormToRemoteUrl(My.Resources.webUploadFileForm, PostVars, files, ReponseServ)
            If Not success Then
                SenseColors.Header = Color.Red
                Me.senseHeaderCtrl.Text = Translate("Upload_failed")

            Else
                SenseColors.Header = Color.Green
                Me.senseHeaderCtrl.Text = Translate("Upload_successfull")
                If Not ReponseServ = "" Then
                    If ReponseServ.StartsWith("[LastUpdate=") Then
                        ' "[LastUpdate=" is 12 characters long, so the date text starts at index
                        ' 12; if "]" is found at index 25, Substring(12, 13) takes the 13
                        ' characters between the tag and the bracket.
                        Dim i As Integer = ReponseServ.IndexOf("]", 12)
                        If i >= 0 Then
                            LastWebSync = DateTime.Parse(ReponseServ.Substring(12, i - 12))
                        End If
                    End If
                End If
            End If
            If Not ReponseServ = "" Then
                SenseMessageBox.Show(ReponseServ, "shoplist-server.example", _
                                              SenseMessageBoxButtons.OK)
            End If
            ' Only the temporary .gz copy is deleted; a failure to delete it is ignored so it
            ' can't change the upload result.
            Try
                If CBool(GetSetCreateRegistryKeyValue("compressData", True, REGKEYS.HKCU, "SoftWare\IxraZo", False)) Then
                    File.Delete(DestinationFile) 'ne pas effacer le fichier original
                End If
            Catch ex As Exception

            End Try
            If success Then Return True
            Return False
        End If

    End Function

#End Region

    ''' <summary>
    ''' Pending changes are handled before the current shop is replaced by a new one that gets its
    ''' name from the prompt.
    ''' </summary>
    Private Sub Shop_New()
        CheckForSaveNeeded(True)
        Dim NewMyShopNew As New NewShop
        Dim rep As DialogResult = InputBox(Translate("textShopCreate"), Translate("shop"), NewMyShopNew.Name)
        Me.Activate()
        If rep = DialogResult.OK Then

            ' A name that already has a .spdcd file in the save folder is refused, so an existing
            ' list is never overwritten.
            If System.IO.File.Exists(NewMyShopNew.SaveListPath & "\" & NewMyShopNew.Name & ".spdcd") Then
                SenseMessageBox.Show(Translate("shop") & " " & NewMyShopNew.Name & " " & _
                                     Translate("already_exists") _
                    , Translate("already_exists"), _
                    SenseMessageBoxButtons.OK)
                Exit Sub
            End If
            ' The new shop becomes current and is marked for saving at once, so it is written even
            ' if nothing is added to it yet.
            MyShopNew = NewMyShopNew
            MyShopNew.NeedToSave = True
            rep = SenseMessageBox.Show(Translate("AccessProperties"), _
                        Translate("Properties"), _
                        SenseMessageBoxButtons.YesNo)
            If rep = DialogResult.Yes Then
            End If

            ' UpdateIhm runs after MyShopNew is replaced, so the display shows the new shop and
            ' not the old one.
            UpdateIhm()

            SenseMessageBox.Show(Translate("going_to") & " " & Translate("store_aisles"), _
            Translate("store_aisles"), _
SenseMessageBoxButtons.OK)

            ' A new shop has no aisles, so the user is taken to the catalog and straight into
            ' adding one.
            Show_Catalog()
            MnuAdd_Click(Nothing, Nothing)
        Else
            Exit Sub
        End If

    End Sub

    Private Function Shop_Save() As Boolean
        ' Saves to the shop's own FilePath; on failure the user is told and False is returned, so
        ' callers can tell the file on disk is not current.
        If Not MyShopNew.Save(MyShopNew.FilePath, MyShopNew, MdlStart.IhmObject, False, Nothing) Then
            SenseMessageBox.Show(Translate("save_failed"), "Error", SenseMessageBoxButtons.OK)
            Return False
        End If
        Return True
    End Function

End Class
