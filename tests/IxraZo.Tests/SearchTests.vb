''' <summary>
''' Drives the main form's quick search from its menu. Typed text lists the matching products with
''' their aisle, and the last item offers to create a product under that text. Tapping a match adds
''' it to the shopping list or removes it, and the create item adds a new product with a list line.
''' Leaving search brings back the list of aisles, each followed by its products.
''' </summary>
Public Class SearchTests

    <Fact>
    Public Sub QuickSearchListsMatchesTicksThemAndCreatesUnknownNames()
        ResetSettings()
        Dim file As String = MakeShop(NewFolder())
        Run({file}, Sub(frm)
                        Dim list As SenseListControl = frm.senseListCtrl
                        frm.MnuShopping_search.PerformClick()
                        Assert.True(frm.PanelSearchTxtBox.Visible)
                        frm.senseTextToFind.Text = "app"
                        WaitFor(Function() list.Count > 0)
                        Dim apple As SensePanelCheckboxItem = list.Item(0)
                        Assert.Equal("Apple", apple.PrimaryText)
                        Assert.StartsWith("Fruits", apple.SecondaryText)
                        ' The matches come first and the create item comes last, so with one match
                        ' the create item is at index 1.
                        Assert.Equal(Translate("create") & " app", CType(list.Item(1), SensePanelItem).PrimaryText)

                        Tap(list, apple, True)
                        Assert.Single(MyShopNew.Prodlst, Function(l) l.Produit.Nom = "Apple")
                        Tap(list, apple, True)
                        Assert.DoesNotContain(MyShopNew.Prodlst, Function(l) l.Produit.Nom = "Apple")
                        ' A third tap adds Apple again, which is why Apple is in the final list.
                        Tap(list, apple, True)

                        frm.senseTextToFind.Text = "kiwi"
                        WaitFor(Function() list.Count = 1)
                        Dim create As SensePanelItem = list.Item(0)
                        Assert.Equal(Translate("create") & " kiwi", create.PrimaryText)
                        ' The name "Butter" is set before the create item is tapped, so it
                        ' replaces the typed "kiwi". Even after two taps, Butter must have exactly
                        ' one list line.
                        EditDialog("Butter")
                        Tap(list, create)
                        Tap(list, create)
                        Dim butter As Produit = MyShopNew.Produits.Single(Function(p) p.Nom = "Butter")
                        Assert.Single(MyShopNew.Prodlst, Function(l) l.Produit Is butter)

                        frm.MnuQuitQuickSearch.PerformClick()
                        Assert.False(frm.PanelSearchTxtBox.Visible)
                        ' Leaving search goes back to the list where each aisle is followed by its
                        ' products. Apple and Butter now appear there.
                        Assert.Equal({"Fruits", "Banana", "Apple", "Butter", "Dairy", "Milk"}, Items(list).Select(Function(i) i.Name).ToArray)
                        Answer("No")
                    End Sub)
    End Sub

End Class
