Imports System.IO

Public Class CatalogTests

    ''' <summary>
    ''' Builds one label per entry in the order Items returns them: entries deriving from
    ''' SensePanelItemBase give their PrimaryText and anything else gives its Name, so a list that
    ''' mixes entry kinds still compares as a plain string array.
    ''' </summary>
    Private Shared Function Names(ByVal list As SenseListControl) As String()
        Return Items(list).Select(Function(i) If(TypeOf i Is SensePanelItemBase, CType(i, SensePanelItemBase).PrimaryText, i.Name)).ToArray
    End Function

    <Fact>
    Public Sub CatalogOpensAnAisleAndTicksProductsOnAndOffTheList()
        ResetSettings()
        Dim file As String = MakeShop(NewFolder())
        Run({file}, Sub(frm)
                        Dim list As SenseListControl = frm.senseListCtrl
                        ' The catalog opens at aisle level and shows the two aisles MakeShop
                        ' seeds, in their stored order.
                        frm.MnuShopping_SwitchToCatalog.PerformClick()
                        Assert.Equal({"Fruits", "Dairy"}, Names(list))
                        ' Tap with True on an aisle opens it, and on a product it flips the tick;
                        ' without True, as further down, it only selects the entry.
                        Tap(list, list.Item(0), True)
                        Assert.Equal({"Banana", "Apple"}, Names(list))
                        ' The tick mirrors the shopping list: the first product already has a line
                        ' and the second has none, as the next steps show.
                        Assert.Equal(ItemStatus.On, CType(list.Item(0), SensePanelCheckboxItem).Status)
                        Assert.Equal(ItemStatus.Off, CType(list.Item(1), SensePanelCheckboxItem).Status)

                        Tap(list, list.Item(1), True)
                        Dim apple As ProdList = MyShopNew.Prodlst.Single(Function(l) l.Produit.Nom = "Apple")
                        ' Ticking a product that had no line adds one, and that new line starts at
                        ' quantity "1".
                        Assert.Equal("1", apple.Qte)
                        Tap(list, list.Item(0), True)
                        ' Unticking removes the line itself rather than leaving it with quantity
                        ' zero.
                        Assert.DoesNotContain(MyShopNew.Prodlst, Function(l) l.Produit.Nom = "Banana")

                        frm.MnuBack.PerformClick()
                        Assert.Equal({"Fruits", "Dairy"}, Names(list))
                        ' Queues a "No" reply for the dialog that comes after the callback
                        ' returns.
                        Answer("No")
                    End Sub)
    End Sub

    <Fact>
    Public Sub CatalogAddsEditsAndDeletesAislesAndProducts()
        ResetSettings()
        Dim file As String = MakeShop(NewFolder())
        Run({file}, Sub(frm)
                        Dim list As SenseListControl = frm.senseListCtrl
                        frm.MnuShopping_SwitchToCatalog.PerformClick()
                        ' EditDialog queues the values that the next edit dialog will return, so
                        ' the menu click that follows runs without user input.
                        EditDialog("Bakery")
                        frm.MnuAdd.PerformClick()
                        Assert.Contains("Bakery", Names(list))
                        Assert.Single(MyShopNew.Rayons, Function(r) r.Nom = "Bakery")
                        EditDialog("Frozen")
                        frm.MnuAdd.PerformClick()
                        ' New aisles are appended after the existing ones in the order they were
                        ' added, not sorted.
                        Assert.Equal({"Fruits", "Dairy", "Bakery", "Frozen"}, Names(list))

                        Tap(list, ItemNamed(list, "Bakery"), True)
                        ' A name and a price: the price string becomes Prix (2.5F), and the
                        ' product joins the aisle that is open at that moment.
                        EditDialog("Bread", "2.5")
                        frm.MnuAdd.PerformClick()
                        Assert.Equal({"Bread"}, Names(list))
                        Dim bread As Produit = MyShopNew.Produits.Single(Function(p) p.Nom = "Bread")
                        Assert.Equal(2.5F, bread.Prix)
                        Assert.Equal("Bakery", bread.Rayon.Nom)
                        ' A product added in the catalog is also put on the shopping list straight
                        ' away.
                        Assert.Contains(MyShopNew.Prodlst, Function(l) l.Produit Is bread)

                        ' A plain tap only selects the entry, so Edit and Delete act on it.
                        Tap(list, list.Item(0))
                        EditDialog("Baguette")
                        frm.MnuEdit.PerformClick()
                        Assert.Equal({"Baguette"}, Names(list))

                        frm.MnuDelete.PerformClick()
                        Assert.Empty(Names(list))
                        ' Deleting a product removes it from both the catalog and any list line
                        ' that points to it.
                        Assert.DoesNotContain(MyShopNew.Produits, Function(p) p.Nom = "Baguette")
                        Assert.DoesNotContain(MyShopNew.Prodlst, Function(l) l.Produit Is bread)

                        frm.MnuBack.PerformClick()
                        Tap(list, ItemNamed(list, "Dairy"))
                        ' Deleting an aisle asks for confirmation, and this queued "OK" accepts
                        ' it.
                        Answer("OK")
                        frm.MnuDelete.PerformClick()
                        Assert.DoesNotContain("Dairy", Names(list))
                        Assert.DoesNotContain(MyShopNew.Rayons, Function(r) r.Nom = "Dairy")
                        ' Deleting the aisle also takes its products and their list lines with it.
                        Assert.DoesNotContain(MyShopNew.Produits, Function(p) p.Nom = "Milk" OrElse p.Nom = "Cheese")
                        Assert.DoesNotContain(MyShopNew.Prodlst, Function(l) l.Produit.Nom = "Milk")
                        Answer("No")
                    End Sub)
        ' The sixth recorded dialog (index 5) is the aisle deletion warning answered above.
        Assert.Contains(Translate("rayon_del_text"), Dialogs(5))
    End Sub

    <Fact>
    Public Sub SortingIsAlphabeticalOrManualAndTheManualOrderIsSaved()
        ResetSettings()
        Dim file As String = MakeShop(NewFolder())
        Run({file}, Sub(frm)
                        Dim list As SenseListControl = frm.senseListCtrl
                        frm.MnuShopping_SwitchToCatalog.PerformClick()
                        ' The sort mode is stored as the string setting "alphaSort", which flips
                        ' between "True" and "False".
                        frm.MnuAlphaSort.PerformClick()
                        Assert.Equal("True", Setting("alphaSort"))
                        Tap(list, ItemNamed(list, "Fruits"), True)
                        ' With alphabetical sorting, Apple comes first, while the first test saw
                        ' Banana first in stored order.
                        Assert.Equal({"Apple", "Banana"}, Names(list))
                        frm.MnuBack.PerformClick()

                        Tap(list, ItemNamed(list, "Dairy"), True)
                        Assert.Equal({"Cheese", "Milk"}, Names(list))
                        Tap(list, list.Item(1))
                        ' Switching to manual order while an item is selected shows the moving
                        ' marker on that item.
                        frm.MnuSortManual.PerformClick()
                        Assert.Equal("False", Setting("alphaSort"))
                        Dim marker As ctlMovingItem = Field(Of ctlMovingItem)(frm, "CtlMovingItem1")
                        Assert.True(marker.Visible)
                        ' Dragging Milk (index 1) over index 0 and releasing it puts it first.
                        Drag(marker, list, frm.PanelHeader, list.Item(1), list.Item(0))
                        Assert.Equal({"Milk", "Cheese"}, Names(list))
                        Tap(list, list.Item(1))
                        For n As Integer = 1 To 2
                            ' OnMouseDown is protected, so reflection raises it on the up button.
                            ' One press moves the selected Cheese to the top, and the second press
                            ' finds it already at the top, so the order stays Cheese, Milk.
                            GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Field(Of Control)(frm, "senseButtonUp"), {New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)})
                        Next
                        Assert.Equal({"Cheese", "Milk"}, Names(list))

                        EditDialog("Yogurt")
                        frm.MnuAdd.PerformClick()
                        Tap(list, list.Item(0))
                        ' The drop lands where the pointer is released, not at the furthest point
                        ' reached. Cheese passes index 2 and then comes back to index 1, which
                        ' gives Milk, Cheese, Yogurt.
                        Drag(marker, list, frm.PanelHeader, list.Item(0), list.Item(2), list.Item(1))
                        Assert.Equal({"Milk", "Cheese", "Yogurt"}, Names(list))
                        Tap(list, list.Item(2))
                        ' Yogurt passes index 0 and is released at index 1, so it ends between
                        ' Milk and Cheese.
                        Drag(marker, list, frm.PanelHeader, list.Item(2), list.Item(0), list.Item(1))
                        Assert.Equal({"Milk", "Yogurt", "Cheese"}, Names(list))
                        frm.MnuStore_Save.PerformClick()
                    End Sub)
        Dim saved As NewShop = OpenShop(file)
        ' After the file is reopened and sorted with TriDesPr, the dairy products keep the order
        ' they were dragged into.
        saved.Produits.Sort(AddressOf MdlStart.TriDesPr)
        Assert.Equal({"Apple", "Banana", "Milk", "Yogurt", "Cheese"}, saved.Produits.Select(Function(p) p.Nom).ToArray)
    End Sub

    ''' <summary>Drags the moving marker from one item over the others given and releases it.</summary>
    Private Shared Sub Drag(ByVal marker As ctlMovingItem, ByVal list As SenseListControl, ByVal header As Panel, ByVal source As SenseListControl.ISenseListItem, ParamArray path As SenseListControl.ISenseListItem())
        ' Both handlers are protected members of Control, so they are reached by reflection.
        Dim move As Reflection.MethodInfo = GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim up As Reflection.MethodInfo = GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For Each item As SenseListControl.ISenseListItem In {source}.Concat(path)
            ' Takes the item's top in screen coordinates, subtracts the header height, and adds
            ' half the item height and the source item's height. For a top of 200, a header of 30,
            ' an item height of 40 and a source height of 40, this gives 200 - 30 + 20 + 40 = 230.
            Dim screenY As Integer = list.PointToScreen(item.ClientRectangle.Location).Y - header.Height + item.Height \ 2 + source.Height
            ' Subtracting the marker's own screen top turns the target into marker-relative Y,
            ' which is what its mouse handlers receive.
            move.Invoke(marker, {New MouseEventArgs(MouseButtons.Left, 0, 10, screenY - marker.PointToScreen(Point.Empty).Y, 0)})
        Next
        ' The release point is fixed because the drop position was already set by the last move.
        up.Invoke(marker, {New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0)})
    End Sub

End Class
