''' <summary>
''' Drives the main shopping-list view through Run with a freshly made shop and checks the list
''' entries on screen against the MyShopNew.Prodlst lines behind them. Taps select or tick lines,
''' queued NumberBox, EditDialog and Answer replies feed the dialogs that the menus raise, and
''' Dialogs records what was asked, for checks after Run returns. The tests cover ticking and
''' quantity edits, the display toggles, list upkeep such as unchecking, renaming, deleting and
''' resetting, and how menu items are enabled depending on the selection or the item under the
''' pointer. Line looks up a list line by product name and gives Nothing once the line is gone.
''' </summary>
Public Class ListTests

    Private Function Line(ByVal name As String) As ProdList
        Return MyShopNew.Prodlst.FirstOrDefault(Function(l) l.Produit.Nom = name)
    End Function

    <Fact>
    Public Sub ShoppingListGroupsTicksEditsQuantityAndFollowsTheDisplayMenu()
        ResetSettings()
        Dim file As String = MakeShop(NewFolder())
        Run({file}, Sub(frm)
                        Dim list As SenseListControl = frm.senseListCtrl
                        ' The header joins the shop name, the translated total-cost label and the
                        ' seeded total of 5.
                        Assert.StartsWith("Test " & Translate("total_cost") & ":5", Header(frm))
                        Dim banana As SensePanelCheckboxItem = ItemNamed(list, "Banana")
                        Assert.Contains("2 kg", banana.SecondaryText)
                        Assert.Contains("(4", banana.SecondaryText)

                        ' The first tap selects Banana, the queued NumberBox value waits, and the
                        ' second tap on the selected line opens the quantity entry, which takes
                        ' the 3.
                        Tap(list, banana)
                        NumberBox(3)
                        Tap(list, banana)
                        Assert.Equal("3", Line("Banana").Qte)
                        Assert.Contains("3 kg", banana.SecondaryText)

                        Tap(list, banana, True)
                        Assert.True(Line("Banana").isBought)
                        Menu(frm, "MnuShopping_HideBought").PerformClick()
                        ' Once Banana is bought and hidden, its aisle has nothing left to show and
                        ' disappears, so only Dairy and Milk remain.
                        Assert.Equal({"Dairy", "Milk"}, Items(list).Select(Function(i) i.Name).ToArray)

                        Menu(frm, "MnuShopping_ShowPrice").PerformClick()
                        ' Turning the price off drops the total from the header and leaves the
                        ' list title and the shop name.
                        Assert.Equal(Translate("Shopping list") & " Test", Header(frm))
                        Menu(frm, "MnuShopping_ShowQte").PerformClick()
                        ' With quantities hidden, the translated quantity abbreviation no longer
                        ' appears in the line text.
                        Assert.DoesNotContain(Translate("Quantité_short"), CType(ItemNamed(list, "Milk"), SensePanelCheckboxItem).SecondaryText)

                        Menu(frm, "MnuShopping_fullScreen").PerformClick()
                        Assert.Equal(FormBorderStyle.None, frm.FormBorderStyle)
                    End Sub)
    End Sub

    <Fact>
    Public Sub ListUpkeepUnchecksResetsDeletesAndEditsLines()
        ResetSettings()
        Dim file As String = MakeShop(NewFolder())
        Run({file}, Sub(frm)
                        Dim list As SenseListControl = frm.senseListCtrl
                        Tap(list, ItemNamed(list, "Banana"), True)
                        Tap(list, ItemNamed(list, "Milk"), True)
                        Menu(frm, "MnuShopping_UncheckAll").PerformClick()
                        Assert.All(MyShopNew.Prodlst, Sub(l) Assert.False(l.isBought))
                        Assert.All(Items(list).OfType(Of SensePanelCheckboxItem), Sub(i) Assert.Equal(ItemStatus.Off, i.Status))

                        Tap(list, ItemNamed(list, "Milk"))
                        EditDialog("Soy milk")
                        Menu(frm, "MnuShopping_Edit").PerformClick()
                        ' Renaming keeps the line at index 3, after Fruits, Banana and Dairy.
                        Assert.Equal("Soy milk", CType(list.Item(3), SensePanelCheckboxItem).PrimaryText)

                        Tap(list, ItemNamed(list, "Banana"))
                        Menu(frm, "MnuShopping_Delete").PerformClick()
                        Assert.Null(Line("Banana"))
                        ' Deleting Banana empties the Fruits aisle, so its header goes too.
                        Assert.Equal({"Dairy", "Milk"}, Items(list).Select(Function(i) i.Name).ToArray)

                        ' Resetting asks two questions. Yes to both keeps the products that remain
                        ' and sets each quantity back to its product's QuantiteBase, while Yes
                        ' then No, further down, leaves the list empty.
                        Answer("Yes", "Yes")
                        Menu(frm, "MnuShopping_ResetList").PerformClick()
                        Assert.Equal({"Soy milk"}, MyShopNew.Prodlst.Select(Function(l) l.Produit.Nom).ToArray)
                        Assert.Equal(MyShopNew.Produits.First(Function(p) p.Nom = "Soy milk").QuantiteBase.ToString, MyShopNew.Prodlst(0).Qte)
                        Answer("Yes", "No")
                        Menu(frm, "MnuShopping_ResetList").PerformClick()
                        Assert.Empty(MyShopNew.Prodlst)
                        Answer("No")
                    End Sub)
        ' Dialog 0 is the rename, so indexes 1 and 2 are the two questions of the first reset.
        Assert.Contains(Translate("reset_list"), Dialogs(1))
        Assert.Contains(Translate("recycled_prod"), Dialogs(2))
    End Sub

    <Fact>
    Public Sub EditAndDeleteFollowTheSelectedLine()
        ResetSettings()
        Run({MakeShop(NewFolder())}, Sub(frm)
                                         ' With nothing selected, Edit does nothing and opens no
                                         ' dialog, which is why Dialogs ends empty.
                                         frm.MnuShopping_Edit.PerformClick()
                                         ' Popping the menu refreshes the Enabled state of its
                                         ' items from the current selection.
                                         Popup(frm.MnuShoppingList)
                                         Assert.False(frm.MnuShopping_Edit.Enabled)
                                         Tap(frm.senseListCtrl, ItemNamed(frm.senseListCtrl, "Milk"))
                                         Popup(frm.MenuItem8)
                                         Assert.True(frm.MnuShopping_Edit.Enabled AndAlso frm.MnuShopping_Delete.Enabled)
                                     End Sub)
        Assert.Empty(Dialogs)
    End Sub

    <Fact>
    Public Sub ContextMenuActsOnTheItemUnderThePointer()
        ResetSettings()
        Dim file As String = MakeShop(NewFolder())
        Run({file}, Sub(frm)
                        Dim list As SenseListControl = frm.senseListCtrl
                        Dim milk As SenseListControl.ISenseListItem = ItemNamed(list, "Milk")
                        ' Moves the real cursor inside Milk's rectangle, 20 and 10 pixels from its
                        ' corner, because the context menu acts on the entry under the pointer,
                        ' not on the selection.
                        Cursor.Position = list.PointToScreen(New Point(milk.ClientRectangle.X + 20, milk.ClientRectangle.Y + 10))
                        Popup(frm.ContextMnuItem)
                        Assert.True(frm.ctxtMnuDel.Enabled)
                        frm.ctxtMnuDel.PerformClick()
                        Assert.Null(Line("Milk"))
                        ' Removing Milk empties Dairy, so that aisle header goes as well.
                        Assert.Equal({"Fruits", "Banana"}, Items(list).Select(Function(i) i.Name).ToArray)
                        frm.CtxtMnuFullScreen.PerformClick()
                        Assert.True(frm.MnuShopping_fullScreen.Checked)
                        Answer("No")
                    End Sub)
    End Sub

End Class
