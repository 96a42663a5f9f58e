' Builds and drives the form's single senseListCtrl in three modes tracked by ListContext: the
' shopping list, the catalog of rayons, and a rayon's products shown as children of a catalog
' entry. FillList and FillMoreList clear the control and rebuild it from MyShopNew collections,
' wiring each generated item to itm_OnClick and, for checkbox items, to itm_OnStatusChanged. Those
' handlers branch on ListContext, so it has to match the list on screen before items are tapped or
' toggled. Every lookup from a product to its shopping-list entry goes through the shared
' NewShop.PrToFind field, assigned just before each Find with FindPlGivenPr. SelectedItem keeps
' PreviousSelectedItem and CurrentSelectedItem in step and marks the chosen item with an arrow
' thumbnail.
Imports IxraZo.SenseTools
Imports IxraZo.MdlStart 
Imports IxraZo.MdlFunctions
Imports StedySoft.SenseSDK
Imports StedySoft.SenseSDK.DrawingCE
Imports StedySoft.SenseSDK.SenseListControl
Imports System.Drawing


Partial Public Class FrmStart
    Inherits Form

#Region " Fill Lists "
    ''' <summary>
    ''' Rebuilds the list either from the shopping entries in Prodlst or from every product in
    ''' Produits, grouped under rayon dividers; only SHOPPING_LIST and CATALOG select a source
    ''' collection.
    ''' </summary>
    Private Sub FillList(ByVal What As SenseTools.Spdcd_Type_Liste)
        'Create all menu items
        If What = Spdcd_Type_Liste.SHOPPING_LIST Then
            ' Shopping-list mode refreshes the header first, so it shows either the total cost or
            ' the plain title, depending on ShowColPrice.
            ShowPrice(MyShopNew.ShowColPrice)
        End If

        ' Typed as Object so one loop can walk either Prodlst or Produits; each element is cast
        ' back to its real type inside the loop.
        Dim myColl As Object = Nothing
        ' Rayon of the last item actually added, compared by reference to decide when a new
        ' divider is needed.
        Dim prevRayon As Rayon = Nothing
        Dim myColelem As Object = Nothing
        Dim MustBeAdded As Boolean
        With senseListCtrl
            'Clear and init
            .Clear()
            ' Scrolling behaviour of the list control, set to the same values as in FillMoreList.
            .MinimumMovement = 15
            .ThreadSleep = 100
            .Velocity = 0.9F
            .Springback = 0.35F
            ' Based on this value we generate the list for product of the shop
            If What = Spdcd_Type_Liste.SHOPPING_LIST Then
                ' The background is set on the DrawingCE.SenseColors type rather than on
                ' senseListCtrl; WhiteSmoke marks the shopping list and LemonChiffon the catalog.
                DrawingCE.SenseColors.List_Background = Color.WhiteSmoke
                ' A divider is emitted whenever the rayon changes between consecutive items, so
                ' the grouping shown depends entirely on this sort order.
                MyShopNew.Prodlst.Sort(AddressOf MdlStart.TriDesCourses)
                myColl = MyShopNew.Prodlst
                myColelem = New ProdList
            ElseIf What = Spdcd_Type_Liste.CATALOG Then
                DrawingCE.SenseColors.List_Background = Color.LemonChiffon
                ' alphaSort is read from HKCU SoftWare\IxraZo with CStr(False) as the default; a
                ' True value selects the alphabetical comparer.
                If GetSetCreateRegistryKeyValue("alphaSort", CStr(False), REGKEYS.HKCU, "SoftWare\IxraZo", False) Then
                    MyShopNew.Produits.Sort(AddressOf MdlStart.TriDesPrAlpha)
                Else
                    MyShopNew.Produits.Sort(AddressOf MdlStart.TriDesPr)
                End If
                myColl = MyShopNew.Produits
                myColelem = New Produit
            End If
        End With
        Dim NewProduit As Produit = Nothing
        Dim NewProdList As ProdList = Nothing
        Dim currentRay As Rayon = Nothing

        For Each myColelem In myColl
            currentRay = Nothing
            NewProduit = Nothing
            NewProdList = Nothing
            'Search the current rayon for Produit or PL object
            If What = Spdcd_Type_Liste.SHOPPING_LIST Then
                NewProdList = CType(myColelem, ProdList)
                NewProduit = NewProdList.Produit
                currentRay = NewProduit.Rayon
            ElseIf What = Spdcd_Type_Liste.CATALOG Then
                NewProduit = CType(myColelem, Produit)
                currentRay = NewProduit.Rayon
                ' PrToFind has to be set before Find because FindPlGivenPr reads it; the result is
                ' Nothing when the product is not on the shopping list.
                NewShop.PrToFind = NewProduit
                NewProdList = MyShopNew.Prodlst.Find(AddressOf NewShop.FindPlGivenPr)
            End If
            'Determine if we create a rayon separtor
            If currentRay IsNot prevRayon Then
                'Create a PL to pass to the build funtion, we don't have one because this is a PR
                Dim itm As New SensePanelDividerItem
                ' The divider is tagged with the Rayon itself so taps on it reach the Rayon branch
                ' of itm_OnClick.
                With itm
                    .Name = currentRay.Nom
                    .Text = currentRay.Nom
                    .Tag = currentRay
                End With
                'If we are in the list view
                If What = Spdcd_Type_Liste.CATALOG Then
                    ' In catalog mode every product is listed, so its rayon always gets a divider.
                    senseListCtrl.AddItem(itm)
                ElseIf What = Spdcd_Type_Liste.SHOPPING_LIST Then
                    ' With the filter on, the divider is only added ahead of an unbought entry.
                    ' Because prevRayon moves only when an item is added, a rayon whose first
                    ' entries are bought still gets its divider just before its first unbought
                    ' entry, and a fully bought rayon gets none.
                    If MyShopNew.FilteredView Then
                        If Not NewProdList.isBought Then
                            senseListCtrl.AddItem(itm)
                        End If
                    Else
                        senseListCtrl.AddItem(itm)
                    End If
                End If
            End If

            ' Catalog items are always added, while a shopping entry is hidden only when
            ' FilteredView is on and it is bought. For example, FilteredView True with isBought
            ' True gives False, and FilteredView False gives True whatever isBought is.
            If What = Spdcd_Type_Liste.CATALOG Then
                MustBeAdded = True
            ElseIf What = Spdcd_Type_Liste.SHOPPING_LIST Then
                'Determine if we want or not to add an elem based in the bought flag
                If MyShopNew.FilteredView And Not NewProdList.isBought Then
                    MustBeAdded = True
                Else
                    If Not MyShopNew.FilteredView Then
                        MustBeAdded = True
                    Else
                        MustBeAdded = False
                    End If
                End If
            End If

            If MustBeAdded Then
                'Create the item
                Dim itm As SensePanelCheckboxItem
                ' Both the product and its list entry are passed on; in catalog mode the entry is
                ' Nothing for products not on the list. The cast expects a SensePanelCheckboxItem
                ' back in these modes.
                itm = CType(BuildSimpleItem(What, NewProduit, NewProdList, currentRay, False, ""), SensePanelCheckboxItem)

                ' Moving prevRayon only here keeps skipped, filtered-out entries from closing a
                ' rayon group.
                prevRayon = currentRay
                'Add to list
                senseListCtrl.AddItem(itm)

                ' Checkbox toggles and taps are routed to handlers that branch on ListContext
                ' rather than on the mode passed to this method.
                AddHandler itm.OnStatusChanged, AddressOf itm_OnStatusChanged
                AddHandler itm.OnClick, AddressOf itm_OnClick
            End If
        Next
        'Then we need to reset the background of the ctrl senselist
        senseListCtrl.Update()
    End Sub


    ''' <summary>
    ''' Builds the top catalog level as one expandable SensePanelMoreItem per rayon. What is fixed
    ''' to CATALOG, so the items always come from MyShopNew.Rayons, and their products are added
    ''' only when one is expanded.
    ''' </summary>
    Private Sub FillMoreList()
        Dim What As SenseTools.Spdcd_Type_Liste = Spdcd_Type_Liste.CATALOG

        Dim myColl As Object = Nothing
        Dim myColelem As Object = Nothing

        With senseListCtrl
            'Clear and init
            .Clear()
            .MinimumMovement = 15
            .ThreadSleep = 100
            .Velocity = 0.9F
            .Springback = 0.35F
            ' Based on this value we generate the list for product of the shop
            If What = Spdcd_Type_Liste.SHOPPING_LIST Then
                DrawingCE.SenseColors.List_Background = Color.WhiteSmoke
                MyShopNew.Prodlst.Sort(AddressOf MdlStart.TriDesCourses)
                myColl = MyShopNew.Prodlst
                myColelem = New ProdList
            ElseIf What = Spdcd_Type_Liste.CATALOG Then
                ' The context menu is removed during the rebuild; Show_Catalog assigns
                ' ContextMnuItem again after this method returns.
                .ContextMenu = Nothing
                DrawingCE.SenseColors.List_Background = Color.LemonChiffon
                MyShopNew.Rayons.Sort(AddressOf MdlStart.TriDesRayons)
                myColl = MyShopNew.Rayons
                myColelem = New Rayon
            End If
        End With
        Dim NewProduit As Produit = Nothing
        Dim NewProdList As ProdList = Nothing
        Dim currentRay As Rayon = Nothing
        Dim mitm As SensePanelMoreItem
        Dim itemImagePath As String
        ' Running position used to renumber rayons in their displayed order.
        Dim LatestRayonOrder As Short = 0
        For Each myColelem In myColl
            currentRay = Nothing
            NewProduit = Nothing
            NewProdList = Nothing
            'Search the current rayon for Produit or PL object
            If What = Spdcd_Type_Liste.SHOPPING_LIST Then
                NewProdList = CType(myColelem, ProdList)
                NewProduit = NewProdList.Produit
                currentRay = NewProduit.Rayon
            ElseIf What = Spdcd_Type_Liste.CATALOG Then
                currentRay = CType(myColelem, Rayon)
                NewProduit = Nothing
                NewProdList = Nothing
            End If


            'Create the MoreList item
            mitm = New SensePanelMoreItem()

            With mitm

                ' KeyRayon, converted to a string, becomes the item name.
                .Name = CType(currentRay.KeyRayon, String)
                .ButtonAnimation = True
                .PrimaryText = currentRay.Nom
                itemImagePath = GetImgSrcPath(currentRay)


                ' The thumbnail is loaded from the rayon's image path; SelectedItem restores it
                ' from the same path when the selection moves away.
                .IThumbnail = getIImageFromFile(itemImagePath)

                .ProcessEntireButton = False
                .ShowSeparator = True
                .Tag = currentRay
                ' Rayons are renumbered to match the sorted display, overwriting earlier values:
                ' with three rayons, the first gets Ordre 0, the next 1 and the last 2.
                currentRay.Ordre = LatestRayonOrder

            End With
            ' Only OnClick is wired here; expansion into products is handled by
            ' OnBeforeShowItemChildren, which fills Children on demand.
            AddHandler mitm.OnClick, AddressOf itm_OnClick
            senseListCtrl.AddItem(mitm)
            LatestRayonOrder += 1

        Next
    End Sub

#End Region

    ''' <summary>
    ''' Clearing PreviousSelectedItem before filling stops SelectedItem from touching an item from
    ''' the discarded list.
    ''' </summary>
    Private Sub Show_ShoppingList()
        ListContext = Spdcd_Type_Liste.SHOPPING_LIST
        PreviousSelectedItem = Nothing
        FillList(Spdcd_Type_Liste.SHOPPING_LIST)
        ' The main menu and the list's context menu are switched to the shopping-list set after
        ' the items exist.
        Me.Menu = MainMenuShoppingList
        senseListCtrl.ContextMenu = ContextMnuItem
    End Sub
    ''' <summary>
    ''' ListContext becomes RAYON here and only changes to CATALOG once a rayon is expanded.
    ''' </summary>
    Private Sub Show_Catalog()
        ListContext = Spdcd_Type_Liste.RAYON
        PreviousSelectedItem = Nothing
        DrawingCE.SenseColors.Header = Color.Black
        ' The header shows the translated catalog label and the shop name;
        ' OnBeforeShowItemChildren appends the rayon name to it.
        senseHeaderCtrl.Text = Translate("catalog") & " " & MyShopNew.Name
        FillMoreList()
        Me.Menu = MainMenuCatalog
        senseListCtrl.ContextMenu = ContextMnuItem
    End Sub

    Private Sub MnuItm_ShoppingList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuItm_ShoppingList.Click, MnuSwitchToShoppingList.Click
        Show_ShoppingList()
    End Sub

    ''' <summary>
    ''' Runs before a rayon's products are shown: it marks the rayon as selected and fills its
    ''' Children if they are empty. OnHideItemChildren clears Children, so the products are rebuilt
    ''' on each expansion and pick up the current sort setting and shopping-list state.
    ''' </summary>
    Private Sub OnBeforeShowItemChildren(ByVal Sender As SenseListControl.ISenseListItem, ByRef Cancel As Boolean)
        ' Set before the child items are built, so their status changes are handled as catalog
        ' products.
        ListContext = Spdcd_Type_Liste.CATALOG
        Dim myitm As SensePanelMoreItem = CType(Sender, SensePanelMoreItem)
        SelectedItem(myitm)
        If myitm.Children.Count = 0 Then
            'On remplis sa liste
            If myitm.Tag.GetType Is GetType(Rayon) Then
                Dim parentRay As Rayon = CType(myitm.Tag, Rayon)
                ' CurrentRayon feeds the header below and is cleared again in OnHideItemChildren.
                CurrentRayon = parentRay
                If GetSetCreateRegistryKeyValue("alphaSort", CStr(False), REGKEYS.HKCU, "SoftWare\IxraZo", False) Then
                    MyShopNew.Produits.Sort(AddressOf MdlStart.TriDesPrAlpha)
                Else
                    MyShopNew.Produits.Sort(AddressOf MdlStart.TriDesPr)
                End If
                ' Counter that renumbers only this rayon's products in sorted order.
                Dim LowerOrder As Integer = 0
                For Each myProduit As Produit In MyShopNew.Produits
                    ' Walks all of the shop's products and keeps those whose KeyRayon matches the
                    ' expanded rayon.
                    If myProduit.KeyRayon = parentRay.KeyRayon Then
                        ' If the rayon holds A, B and C after sorting, their Ordre becomes 0, 1
                        ' and 2; products of other rayons keep their values.
                        myProduit.Ordre = LowerOrder
                        NewShop.PrToFind = myProduit
                        ' Nothing when the product is not yet on the shopping list.
                        Dim item As ProdList = MyShopNew.Prodlst.Find(AddressOf NewShop.FindPlGivenPr)
                        Dim newitm As SensePanelCheckboxItem = CType(BuildSimpleItem(Spdcd_Type_Liste.CATALOG, myProduit, item, parentRay, False, ""), SensePanelCheckboxItem)
                        myitm.Children.Add(newitm)
                        AddHandler newitm.OnStatusChanged, AddressOf itm_OnStatusChanged
                        AddHandler newitm.OnClick, AddressOf itm_OnClick
                        LowerOrder += 1
                    End If
                Next

            ElseIf myitm.Tag.GetType Is GetType(ProdList) Then

            End If
        End If
        'Update Header
        DrawingCE.SenseColors.Header = Color.Black
        ' The header reads catalog, shop name, then ">" and the rayon name, using the CurrentRayon
        ' set above.
        senseHeaderCtrl.Text = Translate("catalog") & " " & MyShopNew.Name & ">" & CurrentRayon.Nom

    End Sub
    ''' <summary>
    ''' Runs once a rayon's products are displayed: it enables the Back menu, records the expanded
    ''' item and leaves manual sort mode if it was on.
    ''' </summary>
    Private Sub OnShowItemChildren(ByVal Sender As SenseListControl.ISenseListItem)
        Me.MnuBack_Catalog.Text = Translate("Produit")
        Me.MnuBack.Enabled = True
        Me.MnuBack.Text = "<-" & Translate("Back")
        ListContext = Spdcd_Type_Liste.CATALOG
        CurrentSelectedMoreItem = CType(Sender, SensePanelMoreItem)
        If MnuSortManual.Checked Then
            CurrentSelectedItem = Nothing
            MnuSortManual.Checked = False
            ' Turns item moving off together with the unchecked menu entry and the cleared
            ' selection.
            Me.CtlMovingItem1.InitMoving(False)
        End If
    End Sub

    ''' <summary>
    ''' Runs when a rayon collapses: it drops the children so the next expansion rebuilds them, then
    ''' puts menus, header and ListContext back to the rayon level.
    ''' </summary>
    Private Sub OnHideItemChildren(ByVal Sender As SenseListControl.ISenseListItem)
        Dim itm As SensePanelMoreItem = CType(Sender, SensePanelMoreItem)
        itm.Children.Clear()
        Me.MnuBack_Catalog.Text = Translate("rayons")
        Me.MnuBack.Enabled = False
        Me.MnuBack.Text = ""
        ListContext = Spdcd_Type_Liste.RAYON

        DrawingCE.SenseColors.Header = Color.Black
        senseHeaderCtrl.Text = Translate("catalog") & " " & MyShopNew.Name
        CurrentRayon = Nothing
        CurrentSelectedMoreItem = Nothing
        ' Manual sort mode is left here as well, so no move carries across levels.
        If MnuSortManual.Checked Then
            CurrentSelectedItem = Nothing
            MnuSortManual.Checked = False
            Me.CtlMovingItem1.InitMoving(False)
        End If
    End Sub

    ''' <summary>
    ''' Handles a checkbox toggle. What the item's Tag holds and what the toggle means both depend
    ''' on ListContext.
    ''' </summary>
    Friend Sub itm_OnStatusChanged(ByVal Sender As Object, ByVal Status As StedySoft.SenseSDK.ItemStatus)
        Dim checkitm As SensePanelCheckboxItem = CType(Sender, SensePanelCheckboxItem)
        Dim myProdL As ProdList
        Dim myPr As Produit
        Select Case ListContext
            Case Spdcd_Type_Liste.SHOPPING_LIST
                myProdL = CType(checkitm.Tag, ProdList)
                ' Opened is the checked state: checking marks the entry bought, and unchecking
                ' clears the flag.
                myProdL.isBought = CType(IIf(checkitm.Status = ItemStatus.Opened, True, False), Boolean)
                myProdL.NeedToSave = True
                SelectedItem(Sender)
                If MyShopNew.FilteredView Then
                    ' In filtered view the toggled item is queued in ItemsToDelete and Timer1 is
                    ' started with a 500 ms interval, instead of the list being changed inside
                    ' this event.
                    ItemsToDelete.Add(checkitm)
                    Timer1.Interval = 500
                    Timer1.Enabled = True

                End If
            Case Spdcd_Type_Liste.CATALOG
                myPr = CType(checkitm.Tag, Produit)
                ' Checking a catalog product adds a new unbought shopping entry whose quantity is
                ' the product's base quantity as text. Prodlst is then resorted to keep the order
                ' FillList uses.
                If Status = ItemStatus.Opened Then
                    Dim NewProdLst As New ProdList
                    With NewProdLst
                        .Produit = myPr
                        .isBought = False
                        .Qte = CStr(myPr.QuantiteBase)
                        .NeedToSave = True
                    End With
                    MyShopNew.Prodlst.Add(NewProdLst)
                    MyShopNew.Prodlst.Sort(AddressOf MdlStart.TriDesCourses)
                Else
                    ' Unchecking finds the product's entry through PrToFind and removes it, then
                    ' flags the shop for saving.
                    NewShop.PrToFind = myPr
                    Dim PLtosupress As ProdList = MyShopNew.Prodlst.Find(AddressOf NewShop.FindPlGivenPr)
                    MyShopNew.Prodlst.Remove(PLtosupress)
                    MyShopNew.NeedToSave = True
                End If
                SelectedItem(Sender)
            Case Spdcd_Type_Liste.SEARCH
                Dim PL As ProdList
                Dim pr As Produit
                ' A search result may carry either a ProdList, when already on the list, or a bare
                ' Produit, so the product is resolved from either.
                If checkitm.Tag.GetType Is GetType(ProdList) Then
                    PL = CType(checkitm.Tag, ProdList)
                    myPr = PL.Produit
                ElseIf checkitm.Tag.GetType Is GetType(Produit) Then
                    pr = CType(checkitm.Tag, Produit)
                    myPr = pr
                End If
                If Status = ItemStatus.Opened Then
                    myFind_AddedPr(myPr)
                    'Update tag so that if we uncheck it then it's easier
                    NewShop.PrToFind = myPr
                    ' After an add, the Tag becomes the new ProdList so a later tap edits the
                    ' quantity; unchecking swaps the Tag back to the Produit.
                    checkitm.Tag = MyShopNew.Prodlst.Find(AddressOf NewShop.FindPlGivenPr)
                Else
                    myFind_DeletedPr(myPr) 'Update tag so that if we uncheck it then it's easier
                    checkitm.Tag = myPr
                End If

                ' The search box is emptied after each toggle in search results.
                Me.senseTextToFind.Text = ""
                'Update the secondary text
                checkitm.SecondaryText = GetSecondaryText(checkitm.Tag, Spdcd_Type_Liste.SEARCH)
                'Refresh
                Me.senseListCtrl.Update()
        End Select
    End Sub

    ''' <summary>
    ''' Lets the user change an entry's quantity through the numeric dialog. A non-numeric Qte is
    ''' first reset to the base quantity: Qte "x" with QuantiteBase 2 opens the dialog at 2 and
    ''' leaves Qte "2" even on cancel. Qte is set from qty and flagged for saving only on OK, and
    ''' the secondary text is refreshed either way.
    ''' </summary>
    Private Sub EditQty(ByVal pl As ProdList, ByVal itm As SenseListControl.ISenseListItem)
        Dim qty As Integer = Nothing
        If Not IsNumeric(pl.Qte) Then
            pl.Qte = CStr(pl.Produit.QuantiteBase)
        End If
        qty = CInt(pl.Qte)
        Dim k As DialogResult = DrawingCE.SenseAPIs.SenseNumericBox.Show(Translate("Quantité"), qty)

        If k = DialogResult.OK Then
            pl.Qte = CStr(qty)
            pl.NeedToSave = True
        End If
        Dim checkitm As SensePanelCheckboxItem = CType(itm, SensePanelCheckboxItem)
        checkitm.SecondaryText = GetSecondaryText(pl, Spdcd_Type_Liste.SHOPPING_LIST)
        Me.senseListCtrl.Update()

    End Sub
    ''' <summary>
    ''' A tap counts as an edit only when the item has a Tag, something was selected before, and
    ''' either the Tag is the same object as the previous item's Tag or the list shows search
    ''' results. Any other tap just selects the item.
    ''' </summary>
    Public Sub itm_OnClick(ByVal Sender As Object)
        Dim itm As SenseListControl.ISenseListItem = CType(Sender, SenseListControl.ISenseListItem)
        'Test if already tapped 
        If Not (itm.Tag Is Nothing) AndAlso Not (Me.PreviousSelectedItem Is Nothing) AndAlso (itm.Tag Is Me.PreviousSelectedItem.Tag Or ListContext = Spdcd_Type_Liste.SEARCH) Then
            ' After a quantity edit there is no Exit Sub, so the tap still reaches SelectedItem.
            If itm.Tag.GetType Is GetType(ProdList) Then
                EditQty(CType(itm.Tag, ProdList), itm)
            ElseIf itm.Tag.GetType Is GetType(Produit) Then
                ' For a bare product, its shopping entry is looked up through PrToFind.
                NewShop.PrToFind = CType(itm.Tag, Produit)
                Dim PL As ProdList = MyShopNew.Prodlst.Find(AddressOf NewShop.FindPlGivenPr)
                If PL Is Nothing Then
                    Dim pos As Short = -1
                    ' pos starts at -1 before GetPrInColl looks up KeyProduit in the shop.
                    Dim pr As Produit = MyShopNew.GetPrInColl(NewShop.PrToFind.KeyProduit, MyShopNew, pos, False, Nothing)
                    If pr Is Nothing Then
                        ' A product missing from the shop goes through the properties dialog. On
                        ' OK the item is refreshed, the product name is searched, and the first
                        ' result is checked and passed to itm_OnStatusChanged, adding it through
                        ' the search path. This expects that product to be the first list item
                        ' after the search.
                        Dim genPRIsPositive As DialogResult = SpdcdItmProperties(NewShop.PrToFind)
                        If genPRIsPositive = DialogResult.OK Then
                            UpdateSenseListItem(itm, senseListCtrl, False)
                            senseTextToFind.Text = NewShop.PrToFind.Nom
                            find_FindIt(True)
                            Dim t As SensePanelCheckboxItem = CType(senseListCtrl.Item(0), SensePanelCheckboxItem)
                            t.Status = ItemStatus.Opened

                            itm_OnStatusChanged(t, ItemStatus.Opened)
                        End If
                    Else
                        ' Property dialogs are not opened while MnuSortManual is checked.
                        If Not MnuSortManual.Checked Then
                            SpdcdItmProperties(NewShop.PrToFind)
                            UpdateSenseListItem(itm, senseListCtrl, False)
                        End If

                    End If
                Else
                    EditQty(PL, itm)
                End If
                ' Exit Sub skips SelectedItem, so the selection marker and PreviousSelectedItem
                ' stay as they were after these edits.
                Exit Sub
            ElseIf itm.Tag.GetType Is GetType(Rayon) Then
                If Not MnuSortManual.Checked Then
                    SpdcdItmProperties(itm.Tag)
                    UpdateSenseListItem(itm, senseListCtrl, False)
                End If
                Exit Sub
            End If

        End If
        SelectedItem(Sender)
    End Sub
    ''' <summary>
    ''' Moves the selection marker: the previous item's thumbnail is restored and Sender gets the
    ''' green arrow, in its 64 variant on VGA screens. Types are matched with exact GetType
    ''' comparisons, so only SensePanelCheckboxItem, SensePanelItem and SensePanelMoreItem return
    ''' True. For any other type the previous item is restored but nothing is marked and False is
    ''' returned.
    ''' </summary>
    Private Function SelectedItem(ByVal Sender As Object) As Object
        If Not Me.PreviousSelectedItem Is Nothing Then
            Dim filename As String = ""
            Dim exportItm As Boolean = False

            If Me.PreviousSelectedItem.GetType Is GetType(SensePanelCheckboxItem) Then
                Dim previtm As SensePanelCheckboxItem = CType(Me.PreviousSelectedItem, SensePanelCheckboxItem)

                ' Exported entries and products get the export icon back; other items reload their
                ' image from the path of the product or rayon in the Tag.
                If previtm.Tag.GetType Is GetType(ProdList) Then
                    Dim pl As ProdList = CType(previtm.Tag, ProdList)
                    filename = GetImgSrcPath(pl.Produit)
                    If pl.Export Then exportItm = True
                ElseIf previtm.Tag.GetType Is GetType(Produit) Then
                    Dim pr As Produit = CType(previtm.Tag, Produit)
                    filename = GetImgSrcPath(pr)
                    If pr.Export Then exportItm = True
                ElseIf previtm.Tag.GetType Is GetType(Rayon) Then
                    Dim ray As Rayon = CType(previtm.Tag, Rayon)
                    filename = GetImgSrcPath(ray)
                End If

                ' Restoring only when the selection changes keeps the arrow on an item that is
                ' tapped again.
                If Sender IsNot Me.PreviousSelectedItem Then
                    previtm.Thumbnail = Nothing
                    If exportItm = True Then
                        previtm.Thumbnail = My.Resources.export
                    Else
                        previtm.IThumbnail = getIImageFromFile(filename)
                    End If
                End If

            ElseIf Me.PreviousSelectedItem.GetType Is GetType(SensePanelMoreItem) Then
                Dim previtm As SensePanelMoreItem = CType(Me.PreviousSelectedItem, SensePanelMoreItem)
                If previtm.Tag.GetType Is GetType(ProdList) Then
                    Dim pl As ProdList = CType(previtm.Tag, ProdList)
                    filename = GetImgSrcPath(pl.Produit)
                    If pl.Export Then exportItm = True
                ElseIf previtm.Tag.GetType Is GetType(Produit) Then
                    Dim pr As Produit = CType(previtm.Tag, Produit)
                    filename = GetImgSrcPath(pr)
                    If pr.Export Then exportItm = True
                ElseIf previtm.Tag.GetType Is GetType(Rayon) Then
                    Dim ray As Rayon = CType(previtm.Tag, Rayon)
                    filename = GetImgSrcPath(ray)
                End If

                If Sender IsNot Me.PreviousSelectedItem Then
                    previtm.Thumbnail = Nothing
                    If exportItm = True Then
                        previtm.Thumbnail = My.Resources.export
                    Else
                        previtm.IThumbnail = getIImageFromFile(filename)
                    End If
                End If


            End If
        End If

        If Sender.GetType Is GetType(SensePanelCheckboxItem) Then
            Dim checkitm As SensePanelCheckboxItem = CType(Sender, SensePanelCheckboxItem)
            ' The arrow is set and both selection fields updated only for a newly chosen item.
            If checkitm IsNot Me.PreviousSelectedItem Then
                checkitm.IThumbnail = Nothing
                If DrawingCE.Resolution.ScreenIsVGA Then
                    checkitm.Thumbnail = My.Resources.fleche_verte_64
                Else
                    checkitm.Thumbnail = My.Resources.fleche_verte
                End If
                Me.PreviousSelectedItem = checkitm
                CurrentSelectedItem = checkitm
                'Set current selectedItem
            End If
            ' In manual sort mode, selecting a checkbox or more item re-arms the mover with the
            ' new selection; a plain SensePanelItem does not.
            If MnuSortManual.Checked Then CtlMovingItem1.InitMoving(MnuSortManual.Checked)
            Return True


        ElseIf Sender.GetType Is GetType(SensePanelItem) Then
            Dim itm As SensePanelItem = CType(Sender, SensePanelItem)
            If itm IsNot Me.PreviousSelectedItem Then
                itm.IThumbnail = Nothing
                If DrawingCE.Resolution.ScreenIsVGA Then
                    itm.Thumbnail = My.Resources.fleche_verte_64
                Else
                    itm.Thumbnail = My.Resources.fleche_verte
                End If
                Me.PreviousSelectedItem = itm
                CurrentSelectedItem = itm
                ''Set current selectedItem
            End If

            Return True

        ElseIf Sender.GetType Is GetType(SensePanelMoreItem) Then
            Dim moreitm As SensePanelMoreItem = CType(Sender, SensePanelMoreItem)

            If moreitm IsNot Me.PreviousSelectedItem Then
                moreitm.IThumbnail = Nothing
                If DrawingCE.Resolution.ScreenIsVGA Then
                    moreitm.Thumbnail = My.Resources.fleche_verte_64
                Else
                    moreitm.Thumbnail = My.Resources.fleche_verte

                End If
                Me.PreviousSelectedItem = moreitm
                CurrentSelectedItem = moreitm
                'Set current selectedItem
            End If
            If MnuSortManual.Checked Then CtlMovingItem1.InitMoving(MnuSortManual.Checked)

            Return True
        End If
        Return False
    End Function

    Private Sub MnuItm_Save_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuItm_Save.Click, MnuStore_Save.Click, MnuShopping_Save.Click
        ' Saves the shop, then sets LastWebSync to the current UTC time before
        ' CheckForSynchroNeeded runs.
        Shop_Save()
        MyShopNew.LastWebSync = Now.ToUniversalTime
        CheckForSynchroNeeded()
    End Sub
    Private Sub MnuExportAll_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Export of the whole list; MnuExportOne_Click passes True for a single entry.
        export(False, senseListCtrl)
    End Sub
    ''' <summary>
    ''' Clears every bought flag, flags each entry for saving and refills the shopping list so all
    ''' entries show again.
    ''' </summary>
    Private Sub MnuDecoche_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuShopping_UncheckAll.Click
        Dim p As ProdList
        For Each p In MyShopNew.Prodlst
            p.isBought = False
            p.NeedToSave = True
        Next
        Show_ShoppingList()
    End Sub
    Private Sub MnuExportOne_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Exporting one entry needs a current selection tagged with a ProdList; otherwise nothing
        ' happens.
        If CurrentSelectedItem Is Nothing Then
            Exit Sub
        End If
        If CurrentSelectedItem.Tag Is Nothing OrElse CurrentSelectedItem.Tag.GetType IsNot GetType(ProdList) Then
            Exit Sub
        End If
        export(True, senseListCtrl)
    End Sub
    Private Sub MenuItemMaximize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuShopping_fullScreen.Click, CtxtMnuFullScreen.Click
        ' IIf inverts Checked, and the context menu's full-screen item is given the same state so
        ' both entries agree.
        MnuShopping_fullScreen.Checked = CType(IIf(MnuShopping_fullScreen.Checked, False, True), Boolean)
        Me.ContextMnuItem.MenuItems(ContextMnuItem.MenuItems.IndexOf(CtxtMnuFullScreen)).Checked = MnuShopping_fullScreen.Checked
        ToggleFullScreen(Me, MnuShopping_fullScreen.Checked)
        ' The full-screen choice marks the shop for saving.
        MyShopNew.NeedToSave = True
    End Sub
    Private Sub MenuItemColQte_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuShopping_ShowQte.Click
        ' The quantity column setting is stored on the shop and applied by refilling the list.
        MnuShopping_ShowQte.Checked = CType(IIf(MnuShopping_ShowQte.Checked, False, True), Boolean)
        MyShopNew.ShowColQuantity = MnuShopping_ShowQte.Checked
        Show_ShoppingList()
    End Sub
    Private Sub MenuItemColPrix_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuShopping_ShowPrice.Click
        MnuShopping_ShowPrice.Checked = CType(IIf(MnuShopping_ShowPrice.Checked, False, True), Boolean)
        MyShopNew.ShowColPrice = MnuShopping_ShowPrice.Checked
        ' Refilling the list calls ShowPrice through FillList, so the header switches between the
        ' total and the title.
        Show_ShoppingList()
        MyShopNew.NeedToSave = True
    End Sub
    ''' <summary>
    ''' With OnOff the header shows the shop name, the translated total_cost label, the total
    ''' rounded to two decimals and the currency, so a total of 12.3456 shows as 12.35. Without it,
    ''' the header shows the translated title and the shop name.
    ''' </summary>
    Private Sub ShowPrice(ByVal OnOff As Boolean)
        DrawingCE.SenseColors.Header = Color.Black
        If OnOff Then
            senseHeaderCtrl.Text = MyShopNew.Name & " " & Translate("total_cost") & ":" & Math.Round(CType(MyShopNew.CalcTotalCost, Double), 2) & " " & MyShopNew.Devise
        Else
            senseHeaderCtrl.Text = Translate("Shopping list") & " " & MyShopNew.Name
        End If
        senseHeaderCtrl.Update()
    End Sub

End Class
