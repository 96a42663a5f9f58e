' Handles the editing side of the main list form: adding, editing and deleting aisles (Rayon),
' products (Produit) and shopping-list lines (ProdList), enabling menu entries, switching between
' alphabetical and manual sorting, and starting the form. Adds and edits go through
' SpdcdItmProperties, which shows FrmSpdcdItem modally and inserts new objects into MyShopNew's
' sorted collections; the handlers then rebuild or refresh senseListCtrl. ListContext decides what
' each handler does, CurrentSelectedItem is the target of delete and edit, and
' MyShopNew.NeedToSave, set by deletions, is what CheckForSaveNeeded asks about. ShowDialog is the
' entry point: it shows the form, opens the file, picks the view, then blocks in Application.Run.
Imports StedySoft.SenseSDK
Imports StedySoft.SenseSDK.SenseListControl
Imports StedySoft.SenseSDK.DrawingCE
Imports StedySoft.SenseSDK.DrawingCE.SenseAPIs
Imports System.Collections.Generic
Imports Microsoft.VisualBasic.FileIO
Partial Public Class FrmStart
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Soft keyboard, turned on when the search box is touched or focused and turned off when the
    ''' list is tapped in search mode.
    ''' </summary>
    Private WithEvents inputPanel1 As New Microsoft.WindowsCE.Forms.InputPanel

    Dim ItemsToDelete As New List(Of SensePanelCheckboxItem)
    ''' <summary>
    ''' Drag-to-reorder helper, hidden at first and added to Controls in the constructor;
    ''' MnuSortManual_Click gives it the list and header before InitMoving is called on it.
    ''' </summary>
    Private WithEvents CtlMovingItem1 As New ctlMovingItem With {.Visible = False}


    ''' <summary>
    ''' What Add does depends on ListContext: in RAYON a new aisle is made through the properties
    ''' dialog, in CATALOG or SEARCH a new product in the current aisle, and in SHOPPING_LIST no
    ''' dialog opens and the catalogue is shown instead.
    ''' </summary>
    Private Sub MnuAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAdd.Click, ctxtMnuAdd.Click


        If ListContext = SenseTools.Spdcd_Type_Liste.RAYON Then
            Dim NewRayon As New Rayon
            Dim rep As DialogResult = SpdcdItmProperties(NewRayon)
            If rep = Windows.Forms.DialogResult.OK Then
                ' An aisle whose key already exists is not added, but the catalogue is still
                ' redisplayed. SpdcdItmProperties has already added an aisle with a new name; it is
                ' taken out and added again below, in its place.
                If MyShopNew.Rayons.Remove(NewRayon) OrElse MyShopNew.GetRInColl(NewRayon.KeyRayon, MyShopNew) Is Nothing Then

                    ' With no current aisle the new one takes the last list index, e.g. 6 rows
                    ' give Ordre 5; otherwise it shares the current aisle's Ordre, and
                    ' TriDesRayons decides where it falls.
                    If CurrentRayon Is Nothing Then
                        NewRayon.Ordre = senseListCtrl.Count - 1
                    Else
                        NewRayon.Ordre = CurrentRayon.Ordre
                    End If

                    MyShopNew.Rayons.Add(NewRayon)
                    MyShopNew.Rayons.Sort(New Comparison(Of Rayon)(AddressOf MdlStart.TriDesRayons))
                End If
                ' The catalogue is rebuilt before focusing, so the indexer lookup by name finds
                ' the new aisle's row.
                Show_Catalog()


                senseListCtrl.FocusedItem = senseListCtrl(NewRayon.Nom)
            End If

        ElseIf ListContext = SenseTools.Spdcd_Type_Liste.CATALOG Or ListContext = SenseTools.Spdcd_Type_Liste.SEARCH Then

            Dim NewProduit As Produit
            NewProduit = New Produit With {.Nom = ""}
            ' Attaching the current aisle before the dialog opens makes the new product belong to
            ' the aisle being viewed unless the dialog changes it.
            NewProduit.Rayon = CurrentRayon
            Dim rep As DialogResult = SpdcdItmProperties(NewProduit)


            If rep = Windows.Forms.DialogResult.OK Then

                ' SpdcdItmProperties has already tested by name; this second test goes by
                ' KeyProduit, and the product is added only if that key is not found either.
                If MyShopNew.GetPrInColl(NewProduit.KeyProduit, MyShopNew) Is Nothing Then
                    MyShopNew.Produits.Add(NewProduit)

                    MyShopNew.Produits.Sort(New Comparison(Of Produit)(AddressOf MdlStart.TriDesPr))

                End If  'cas d'un produit déjà existant en base. On n'ajoute pas le produit, mais on pourrrait comparer les 2 fiches et demander choix à l'user...

                If ListContext = SenseTools.Spdcd_Type_Liste.CATALOG Then

                    ' In catalogue view the row is built and wired by hand, so the list need not
                    ' be rebuilt; it goes both into the open aisle's children and into the visible
                    ' list.
                    Dim itm As SensePanelCheckboxItem = SenseTools.BuildSimpleItem(SenseTools.Spdcd_Type_Liste.CATALOG, NewProduit, Nothing, NewProduit.Rayon)

                    'Ajout de l'item dans la liste
                    AddHandler itm.OnClick, New SensePanelCheckboxItem.ClickEventHandler(AddressOf itm_OnClick)
                    AddHandler itm.OnStatusChanged, New SensePanelCheckboxItem.StatusEventHandler(AddressOf itm_OnStatusChanged)

                    CurrentSelectedMoreItem.Children.Add(itm)

                    senseListCtrl.AddItem(itm)

                    ' The product is read back from the row's Tag, and its Ordre becomes the row's
                    ' index, e.g. 9 rows after adding give Ordre 8.
                    NewProduit = itm.Tag
                    NewProduit.Ordre = senseListCtrl.Count - 1

                    itm.Status = ItemStatus.TO_BUY
                    ' The status handler is called directly after setting Status so a new product
                    ' gets the same to-buy processing as one ticked by the user.
                    itm_OnStatusChanged(itm, ItemStatus.TO_BUY)

                    senseListCtrl.FocusedItem = senseListCtrl(NewProduit.Nom)


                ElseIf ListContext = SenseTools.Spdcd_Type_Liste.SEARCH Then

                    ' In search view the new name becomes the search text and the search runs at
                    ' once; the first result row is then taken as the new product and marked to
                    ' buy.
                    senseTextToFind.Text = NewProduit.Nom

                    MdlFind.find_FindIt(True)

                    Dim itm As SensePanelCheckboxItem = senseListCtrl.Item(0)
                    itm.Status = ItemStatus.TO_BUY
                    itm_OnStatusChanged(itm, ItemStatus.TO_BUY)

                End If


            End If


        ElseIf ListContext = SenseTools.Spdcd_Type_Liste.SHOPPING_LIST Then

            Show_Catalog()

        End If
        
    End Sub

    ''' <summary>
    ''' Shows FrmSpdcdItem modally on the given object and returns its result. On OK, a Produit or
    ''' Rayon whose name is not yet in MyShopNew is added and the collection re-sorted; an object
    ''' being edited is found by name and is not added twice. Callers refresh the list themselves.
    ''' </summary>
    Private Function SpdcdItmProperties(ByRef SpdcdObj As Object) As DialogResult

        MdlFunctions.Patientez(True)


        Dim ShopProperties_form As New FrmSpdcdItem
        Dim rep As DialogResult = ShopProperties_form.ShowDialog(SpdcdObj)

        ' Brings the main form back to the front once the modal dialog closes.
        Activate()

        ShopProperties_form.Dispose()
        ShopProperties_form = Nothing


        If rep = Windows.Forms.DialogResult.OK Then

            ' GetType Is compares exact types, so only a Produit or Rayon itself, not a derived
            ' type, takes these branches.
            If SpdcdObj.GetType Is GetType(Produit) Then
                Dim NewProduit As Produit = SpdcdObj

                If MyShopNew.GetPrInColl(NewProduit.Nom, MyShopNew) Is Nothing Then

                    MyShopNew.Produits.Add(NewProduit)
                    MyShopNew.Produits.Sort(New Comparison(Of Produit)(AddressOf MdlStart.TriDesPr))

                End If

            ElseIf SpdcdObj.GetType Is GetType(Rayon) Then

                Dim NewRayon As Rayon = SpdcdObj


                If MyShopNew.GetRInColl(NewRayon.Nom, MyShopNew) Is Nothing Then

                    MyShopNew.Rayons.Add(NewRayon)
                    MyShopNew.Rayons.Sort(New Comparison(Of Rayon)(AddressOf MdlStart.TriDesRayons))

                End If

            End If

        End If

        Return rep

    End Function

    ''' <summary>
    ''' Delete and Edit need a selected row. The online entries need both a stored web user name and
    ''' password; Synchronise also needs WebSync on the shop.
    ''' </summary>
    Private Sub MnuProductsCatalog_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuProductsCatalog.Popup

        If CurrentSelectedItem Is Nothing Then
            MnuDelete.Enabled = False
            MnuEdit.Enabled = False
        Else
            MnuDelete.Enabled = True
            MnuEdit.Enabled = True
        End If

        ' on teste :
        Dim EnableMenu As Boolean
        ' Or, unlike OrElse, reads both registry values; either one empty disables all online
        ' entries.
        If GetSetCreateRegistryKeyValue("WebUserName", "", REGKEYS.HKCU, "SoftWare\IxraZo") = "" Or GetSetCreateRegistryKeyValue("WebPassword", "", REGKEYS.HKCU, "SoftWare\IxraZo") = "" Then
            EnableMenu = False
        Else
            EnableMenu = True
        End If

        MnuProductsCatalog_onLine_CheckMessages.Enabled = EnableMenu
        MnuProductsCatalog_onLine_Synchronise.Enabled = EnableMenu
        MnuProductsCatalog_onLine_ViewLists.Enabled = EnableMenu
        MnuProductsCatalog_onLineSendToUser.Enabled = EnableMenu


        ' Leaving here keeps Synchronise disabled with the others when credentials are missing.
        If Not EnableMenu Then Exit Sub

        If MyShopNew.WebSync Then
            EnableMenu = True
        Else
            EnableMenu = False
        End If

        MnuProductsCatalog_onLine_Synchronise.Enabled = EnableMenu

    End Sub

    Private Sub MnuDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuDelete.Click, ctxtMnuDel.Click
        '---------------------------------------------------------
        '  Si c'est des produit : le delete est une suppression définitive
        '  Si c'est une ligne de liste de courses : le delete est un simple effacement de la ligne. Il n'y a donc pas de demande de confirmation de la suppression;
        '  Si c'est un rayon : le delete est une suppression définitive. Dans ce cas : 
        '---------------------------------------------------------


        'Récupère l'item sélectionné
        If CurrentSelectedItem Is Nothing Then Exit Sub
        Dim SelectedSpdcdItem As SenseListControl.ISenseListItem = CurrentSelectedItem

        ' The row's Tag type selects the delete rule: product, aisle or shopping-list line.
        If SelectedSpdcdItem.Tag.GetType Is GetType(Produit) Then
            Dim Produit As Produit = SelectedSpdcdItem.Tag
            ' FindPlGivenPr reads NewShop.PrToFind, so it must be set before the Find call; the
            ' line found for the product is removed before the product itself.
            NewShop.PrToFind = Produit
            Dim PlToDelete As ProdList = MyShopNew.Prodlst.Find(AddressOf NewShop.FindPlGivenPr)
            If PlToDelete IsNot Nothing Then
                MyShopNew.Prodlst.Remove(PlToDelete)
            End If
            MyShopNew.Produits.Remove(Produit)
            senseListCtrl.RemoveItem(SelectedSpdcdItem)
            Me.senseListCtrl.Update()
            MyShopNew.NeedToSave = True

        ElseIf SelectedSpdcdItem.Tag.GetType Is GetType(Rayon) Then

            ' Only aisle deletion asks for confirmation; Cancel leaves before anything is changed.
            Dim rep As DialogResult = SenseMessageBox.Show(Translate("rayon_del_text"), Translate("rayon_del_title"), SenseMessageBoxButtons.OKCancel)
            If rep = Windows.Forms.DialogResult.Cancel Then Exit Sub

            Dim Rayon As Rayon = SelectedSpdcdItem.Tag
            ' RaToFind feeds FindPrGivenRa the same way PrToFind feeds the line search.
            NewShop.RaToFind = Rayon
            ' Every shopping-list line of every product in the aisle is removed. Products and the
            ' aisle itself go only in RAYON view; e.g. an aisle of 3 products with 2 on the list
            ' loses 2 lines in shopping view, while products and aisle stay.
            Dim LstProdToDelete As List(Of Produit) = MyShopNew.Produits.FindAll(AddressOf NewShop.FindPrGivenRa)
            For Each Produit As Produit In LstProdToDelete
                NewShop.PrToFind = Produit
                Dim LstPlToDelete As List(Of ProdList) = MyShopNew.Prodlst.FindAll(AddressOf NewShop.FindPlGivenPr)
                For Each Pl As ProdList In LstPlToDelete
                    MyShopNew.Prodlst.Remove(Pl)

                Next
                If ListContext = SenseTools.Spdcd_Type_Liste.RAYON Then MyShopNew.Produits.Remove(Produit)
            Next
            If ListContext = SenseTools.Spdcd_Type_Liste.RAYON Then MyShopNew.Rayons.Remove(Rayon)

            MyShopNew.NeedToSave = True

            If ListContext = SenseTools.Spdcd_Type_Liste.RAYON Then

                senseListCtrl.RemoveItem(SelectedSpdcdItem)
                Me.senseListCtrl.Update()

            ElseIf ListContext = SenseTools.Spdcd_Type_Liste.SHOPPING_LIST Then
                'cas de suppression d'un rayon en mode shopping list : comme tous les produits liés ont été effacés, l'affichage de la liste de course est de nouveau tout entier affiché.
                Show_ShoppingList()
            End If

        ElseIf SelectedSpdcdItem.Tag.GetType Is GetType(ProdList) Then

            'on effecture le delete
            Me.MnuDelItem_Click(sender, e)


        End If

    End Sub

    ''' <summary>
    ''' A shopping-list line is edited through its Produit; aisles and products are edited directly.
    ''' On OK the row is redrawn and selected again.
    ''' </summary>
    Private Sub MnuEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuEdit.Click, MnuShopping_Edit.Click, ctxtMnuMod.Click
        '-------------------------------------------------------
        ' ON PEUT MODIFIER : LES PRODUITS, LES RAYONS, LES LIGNES DE LISTE DE COURSES, EN SIMPLE ET EN MULTIPLE
        '-------------------------------------------------------
        Dim SelectedSpdcdItem As SenseListControl.ISenseListItem = CurrentSelectedItem

        ' Nothing is done without a selected row carrying a Tag.
        If SelectedSpdcdItem Is Nothing OrElse SelectedSpdcdItem.Tag Is Nothing Then Exit Sub

        If SelectedSpdcdItem.Tag.GetType Is GetType(ProdList) Then

            Dim Pl As ProdList = SelectedSpdcdItem.Tag
            If SpdcdItmProperties(Pl.Produit) = Windows.Forms.DialogResult.OK Then

                'update de l'item sur l'IHM
                SenseTools.UpdateSenseListItem(SelectedSpdcdItem, senseListCtrl)
                PreviousSelectedItem = Nothing
                SelectedItem(SelectedSpdcdItem)
            End If

        Else

            If SpdcdItmProperties(SelectedSpdcdItem.Tag) = Windows.Forms.DialogResult.OK Then

                SenseTools.UpdateSenseListItem(SelectedSpdcdItem, senseListCtrl)
                PreviousSelectedItem = Nothing
                SelectedItem(SelectedSpdcdItem)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Selects the row under the stylus before the menu opens; if no row is hit the previous
    ''' selection is kept, and Delete and Modify follow whether any row is selected.
    ''' </summary>
    Private Sub ContextMnuItem_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMnuItem.Popup
        '----------------------------------------------------------------------------
        ' selection d'un items avant affichage du menu contextuel
        '-----------------------------------------------------------------------------
        Dim SelectedItem As SenseListControl.ISenseListItem = SenseTools.GetItemAtPoint(Control.MousePosition, senseListCtrl, Nothing)
        If Not SelectedItem Is Nothing Then
            Me.SelectedItem(SelectedItem)
        End If

        ' IIf returns Object, which is converted to Boolean for Enabled.
        ctxtMnuDel.Enabled = IIf(Not CurrentSelectedItem Is Nothing, True, False)
        ctxtMnuMod.Enabled = IIf(Not CurrentSelectedItem Is Nothing, True, False)
    End Sub

    Private Sub MnuAlphaSort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAlphaSort.Click

        ' Alphabetical and manual sorting are mutually exclusive. The choice is stored under
        ' HKCU\SoftWare\IxraZo.
        MnuAlphaSort.Checked = IIf(MnuAlphaSort.Checked = True, False, True)
        MnuSortManual.Checked = False
        GetSetCreateRegistryKeyValue("alphaSort", MnuAlphaSort.Checked, REGKEYS.HKCU, "SoftWare\IxraZo", True)

    End Sub

    ''' <summary>
    ''' Shows the settings dialog on MyShopNew; the display is refreshed whatever button closed it.
    ''' </summary>
    Private Sub MnuSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSettings.Click, MnuStore_settings.Click, Mnushopping_settings.Click
        '-------------------------------------------------------------
        ' affichage de l'écran des préférences
        '--------------------------------------------------------------
        Dim ShopParam_form As New FrmSettings
        Dim repForm As DialogResult
        repForm = ShopParam_form.ShowDialog(MyShopNew)
        '--------------------------------------------------------------
        ' Mets à jour l'affichage suite aux modifs 
        '--------------------------------------------------------------
        UpdateIhm()
        ShopParam_form.Dispose()


    End Sub

    ''' <summary>
    ''' Applies the SenseSDK style values, fonts and sizes from the shop settings, and sets the sort
    ''' and view menu checks from the registry and the shop's flags. Called at start-up and after
    ''' the settings dialog.
    ''' </summary>
    Private Sub UpdateIhm()

        'ajoute mode d'affichage
        ' feuille des styles :
        SenseFontSizes.Header = 9
        SenseColors.Header = Color.Black
        SenseFontSizes.Divider = MyShopNew.FontSize
        SenseColors.Divider = Color.White
        SenseFontNames.Divider = MyShopNew.Font

        SenseFontSizes.Panel_Large = MyShopNew.FontSize

        SenseFontNames.Panel_Large = MyShopNew.Font

        SenseColors.HighLight = Color.DarkMagenta

        SenseColors.List_Scroll_Indicator = Color.BlueViolet

        '-------------------------------------------------------------
        ' affichage de l'ecran princiapl : menus de tri et de filtre
        '--------------------------------------------------------------
        MnuAlphaSort.Checked = GetSetCreateRegistryKeyValue("alphaSort", False, REGKEYS.HKCU, "SoftWare\IxraZo")
        ' These menu checks mirror the shop's own display flags rather than registry values.
        MnuShopping_HideBought.Checked = MyShopNew.FilteredView
        MnuShopping_ShowPrice.Checked = MyShopNew.ShowColPrice
        MnuShopping_ShowQte.Checked = MyShopNew.ShowColQuantity

    End Sub
    ''' <summary>
    ''' Entry point of the main form; does not return until the form closes, because Application.Run
    ''' runs at the end.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByVal SpdcdFile As String)
        '--------------------------------------------------------------
        ' lancement de la prgme
        ' Un argument de ligne de commande designe le fichier choisi
        ' sinon par default le dernier fichier choisi est lance
        '--------------------------------------------------------------


        senseHeaderCtrl.Text = "IxraZo " & GetVersion.ToString
        ' The form is shown modelessly first so the header and list are visible while the file
        ' loads. Application.Run at the end runs it until the app closes.
        Me.Show()

        Me.Activate()
        UpdateIhm()
        Me.Refresh()
        ' The header text is captured after the view is built and put back after the update and
        ' message checks, so the header shows the view's title again once they have run.
        Dim SenseHeader_txt As String = senseHeaderCtrl.Text

        IhmObject = senseHeaderCtrl
        ' The result of opening the file is not used; the view is chosen from MyShopNew either
        ' way.
        If Shop_open(SpdcdFile) Then

        End If

        '----------------------------------------------------------------------
        ' Affichage du shoping list si plusieures articles restants a acheter
        '----------------------------------------------------------------------
        If MyShopNew.Prodlst.Count = 0 Then
            ' An empty shopping list opens on the catalogue; otherwise the shopping list is shown.
            Show_Catalog()
        Else
            Show_ShoppingList()
        End If
        SenseHeader_txt = senseHeaderCtrl.Text

        'vérification des maj disponibles
        CheckForUpdate(True)

        'Vérification du courrier
        Dim MsgChecking As Boolean = GetSetCreateRegistryKeyValue("MsgChecking", True, REGKEYS.HKCU, "SoftWare\IxraZo")
        ' The message check is started through its menu handler, with no sender or arguments.
        If MsgChecking Then Me.MainMenu_online_CheckMessage_Click(Nothing, Nothing)

        senseHeaderCtrl.Text = SenseHeader_txt

        ' Runs the form's message loop on this form, blocking until it closes.
        Application.Run(Me)

    End Sub


    ''' <summary>
    ''' Same credentials rule as the catalogue menu; here Delete and Edit are enabled only when the
    ''' selected row is a shopping-list line.
    ''' </summary>
    Private Sub MnuShoppingList_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuShoppingList.Popup, MenuItem8.Popup

        ' on teste :
        Dim EnableMenu As Boolean
        If GetSetCreateRegistryKeyValue("WebUserName", "", REGKEYS.HKCU, "SoftWare\IxraZo") = "" Or GetSetCreateRegistryKeyValue("WebPassword", "", REGKEYS.HKCU, "SoftWare\IxraZo") = "" Then
            EnableMenu = False
        Else
            EnableMenu = True
        End If

        With Me
            .MnuShoppingList_OnLine_CheckMessages.Enabled = EnableMenu
            .MnuShoppingList_OnLine_SendToUser.Enabled = EnableMenu
            .MnuShoppingList_OnLine_Synchronise.Enabled = EnableMenu
            .MnuShoppingList_OnLine_ViewLists.Enabled = EnableMenu
        End With

        If EnableMenu AndAlso MyShopNew.WebSync Then
            EnableMenu = True
        Else
            EnableMenu = False
        End If

        MnuShoppingList_OnLine_Synchronise.Enabled = EnableMenu

        If Not CurrentSelectedItem Is Nothing _
            AndAlso Not CurrentSelectedItem.Tag Is Nothing _
            AndAlso CurrentSelectedItem.Tag.GetType Is GetType(ProdList) Then
            MnuShopping_Delete.Enabled = True
            MnuShopping_Edit.Enabled = True
        Else
            MnuShopping_Delete.Enabled = False
            MnuShopping_Edit.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Synchronises with the web site only when the shop has WebSync set.
    ''' </summary>
    Private Sub CheckForSynchroNeeded()
        If MyShopNew.WebSync Then
            'synchronisation avec le site
            synchronise()
        End If
    End Sub

    ''' <summary>
    ''' Returns True when nothing needs saving or the user chose Yes (save, and with AllowUpload
    ''' stamp LastWebSync and sync). No returns False; Cancel returns Nothing, which a Boolean
    ''' function yields as False, the same as No.
    ''' </summary>
    Private Function CheckForSaveNeeded(Optional ByVal AllowUpload As Boolean = True) As Boolean

        If MyShopNew.NeedToSave Then

            Dim answer As MsgBoxResult
            answer = SenseMessageBox.Show(Translate("save"), Translate("saving"), SenseMessageBoxButtons.YesNoCancel)

            If MsgBoxResult.Yes = answer Then

                'effectue le save
                'sauvegarde du fichier
                Shop_Save()

                If AllowUpload Then
                    ' The sync time is stamped in UTC before synchronising, and only when
                    ' uploading is allowed.
                    MyShopNew.LastWebSync = Now.ToUniversalTime
                    'synchronisation avec le site
                    CheckForSynchroNeeded()
                End If

                Return True

            ElseIf MsgBoxResult.No = answer Then
                Return False
            Else
                Return Nothing
            End If

        Else
            Return True
        End If

    End Function

    Private Sub senseListCtrl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles senseListCtrl.MouseDown
        ' In search view, tapping the list takes focus from the search box and hides the keyboard.
        If ListContext = SenseTools.Spdcd_Type_Liste.SEARCH Then
            senseListCtrl.Focus()
            inputPanel1.Enabled = False
        End If


        ' In manual sort mode every tap on the list re-arms the drag helper.
        If MnuSortManual.Checked = True Then
            CtlMovingItem1.InitMoving(True)
        End If



    End Sub

    Private Sub senseTextToFind_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles senseTextToFind.MouseDown
        senseTextToFind.Focus()
        inputPanel1.Enabled = True
    End Sub

    ''' <summary>
    ''' Each keystroke stops and restarts the search timer, so its 600 ms count starts again from
    ''' the last change and typing quickly starts a single search.
    ''' </summary>
    Private Sub senseTextToFind_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles senseTextToFind.TextChanged
        If ListContext = SenseTools.Spdcd_Type_Liste.SEARCH Then
            With MdlFind.TimerInput
                .Enabled = False
                .Interval = 600
                .Enabled = True
            End With
        End If
    End Sub

    Private Sub senseTextToFind_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles senseTextToFind.GotFocus
  
        ' Clears the box only while it still shows the translated hint text, so typed text is
        ' kept.
        If senseTextToFind.Text = Translate("TxtToFind.Text") Then
            senseTextToFind.Text = ""
        End If

        inputPanel1.Enabled = True

    End Sub

    Private Sub senseButtonUp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles senseButtonUp.MouseDown
        ' ItemMove returns the moved row, which stays selected after moving up.
        SelectedItem(SenseTools.ItemMove(CurrentSelectedItem, senseListCtrl, SenseTools.Sens.HAUT))
    End Sub

    Private Sub SenseButtonDown_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SenseButtonDown.MouseDown
        SelectedItem(SenseTools.ItemMove(CurrentSelectedItem, senseListCtrl, SenseTools.Sens.BAS))
    End Sub

    Private Sub MnuSortManual_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSortManual.Click

        If MnuAlphaSort.Checked Then MnuAlphaSort.Checked = False
        ' Manual sort turns alphabetical sort off and stores that choice before toggling manual
        ' mode.
        GetSetCreateRegistryKeyValue("alphaSort", MnuAlphaSort.Checked, REGKEYS.HKCU, "SoftWare\IxraZo", True)

        With Me
            .MnuSortManual.Checked = IIf(.MnuSortManual.Checked = True, False, True)
            ' The helper is given the list and header before InitMoving, which starts or stops
            ' drag mode from the new check state.
            .CtlMovingItem1.senseListCtrl = .senseListCtrl
            .CtlMovingItem1.PanelHeader = .PanelHeader

            .CtlMovingItem1.InitMoving(.MnuSortManual.Checked)
        End With


    End Sub

    Private Sub PanelSort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelSort.Click
        ' Docking the list with Fill makes it take the form's whole client area.
        senseListCtrl.Dock = DockStyle.Fill
        senseListCtrl.Width = Me.Width

    End Sub

    Public Sub New()

        InitializeComponent()

        ' The drag helper is added only after InitializeComponent has built the form's controls.
        Me.Controls.Add(CtlMovingItem1)

    End Sub

    ''' <summary>
    ''' A row the drag helper reports as moved becomes the current selection.
    ''' </summary>
    Private Sub CtlMovingItem1_MovedItemSelected(ByVal item As SenseListControl.ISenseListItem) Handles CtlMovingItem1.MovedItemSelected

        SelectedItem(item)

    End Sub

    Private Sub MnuBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuBack.Click
        ' Goes back from an opened aisle to the level above in the list.
        senseListCtrl.ShowParent()


    End Sub

End Class
