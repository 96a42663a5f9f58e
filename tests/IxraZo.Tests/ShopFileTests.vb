Imports System.IO

Public Class ShopFileTests

    <Fact>
    Public Sub NewShopAsksItsNameRefusesAnExistingOneAndGoesToTheAisles()
        ResetSettings()
        Dim savePath As String = Setting("SavePath")
        ' A shop named "Taken" in SavePath makes the first new name clash.
        MakeShop(savePath, "Taken")
        Dim shopFile As String = MakeShop(NewFolder())
        Run({shopFile}, Sub(frm)
                        ' The name and the OK are supplied before the menu click that asks for
                        ' them. Dialogs(1) holds the "already exists" message because Dialogs(0)
                        ' is the creation prompt checked after Run.
                        AnswerInput("Taken")
                        Answer("OK")
                        frm.MnuShopping_new.PerformClick()
                        Assert.Contains(Translate("already_exists"), Dialogs(1))
                        ' The refused name leaves the shop that was open, "Test", in place.
                        Assert.Equal("Test", MyShopNew.Name)

                        AnswerInput("Market")
                        Answer("No", "OK")
                        ' "Produce" names the first aisle of the new shop, and the form then
                        ' switches to the catalog menu.
                        EditDialog("Produce")
                        frm.MnuShopping_new.PerformClick()
                        Assert.Equal("Market", MyShopNew.Name)
                        Assert.Equal({"Produce"}, MyShopNew.Rayons.Select(Function(r) r.Nom).ToArray)
                        Assert.Same(Field(Of MainMenu)(frm, "MainMenuCatalog"), frm.Menu)

                        frm.MnuStore_Save.PerformClick()
                        ' Saving writes Market.spdcd into SavePath, and reopening that file shows
                        ' the name was kept.
                        Assert.True(File.Exists(Path.Combine(savePath, "Market.spdcd")))
                        Assert.Equal("Market", OpenShop(Path.Combine(savePath, "Market.spdcd")).Name)
                    End Sub)
        Assert.Contains(Translate("textShopCreate"), Dialogs(0))
    End Sub

    <Fact>
    Public Sub OpenPicksAShopFileAndOffersToSaveTheUnsavedOne()
        ResetSettings()
        Dim folder As String = NewFolder()
        Dim first As String = MakeShop(folder, "First")
        MakeShop(folder, "Second")
        File.WriteAllText(Path.Combine(folder, "notes.txt"), "not a shop")
        File.WriteAllText(Path.Combine(folder, "Broken.spdcd"), "not a shop")
        Directory.CreateDirectory(Path.Combine(folder, "sub"))
        Run({first}, Sub(frm)
                         Dim list As SenseListControl = frm.senseListCtrl
                         ' Ticking Banana leaves an unsaved change. Answering Yes to the save
                         ' prompt writes First before the picker opens, so the file already has
                         ' Banana bought.
                         Tap(list, ItemNamed(list, "Banana"), True)
                         Answer("Yes")
                         frm.MnuShopping_open.PerformClick()
                         Assert.True(OpenShop(first).Prodlst.Single(Function(l) l.Produit.Nom = "Banana").isBought)

                         Dim picker As ctlFileSelect = Field(Of ctlFileSelect)(frm, "FileSelect")
                         Dim files As SenseListControl = Field(Of SenseListControl)(picker, "senseFileList")
                         ' The picker lists "..", then folders, then the .spdcd files, and leaves
                         ' out notes.txt. Broken.spdcd is listed, and Item(4) is Second.spdcd.
                         Assert.Equal({"..", "sub", "Broken.spdcd", "First.spdcd", "Second.spdcd"}, Items(files).Select(Function(i) CType(i, SensePanelItemBase).PrimaryText).ToArray)
                         Tap(files, files.Item(4))
                         Assert.False(picker.Visible)
                         Assert.Equal("Second", MyShopNew.Name)
                         Assert.Same(Field(Of MainMenu)(frm, "MainMenuShoppingList"), frm.Menu)

                         frm.MnuShopping_open.PerformClick()
                         picker = Field(Of ctlFileSelect)(frm, "FileSelect")
                         ' Cancel keeps the current shop and the shopping-list menu.
                         Press(frm, "Cancel")
                         Assert.Equal("Second", MyShopNew.Name)
                         Assert.Same(Field(Of MainMenu)(frm, "MainMenuShoppingList"), frm.Menu)

                         Answer("OK")
                         frm.MnuShopping_open.PerformClick()
                         files = Field(Of SenseListControl)(Field(Of ctlFileSelect)(frm, "FileSelect"), "senseFileList")
                         ' Item(2) is Broken.spdcd. After OK dismisses the error, Second stays
                         ' open with its two lines.
                         Tap(files, files.Item(2))
                         Assert.Equal("Second", MyShopNew.Name)
                         Assert.Equal(2, MyShopNew.Prodlst.Count)

                         ' With the folder deleted the save cannot succeed. The three answers
                         ' cover the dialogs that follow, and afterwards every link must still be
                         ' set.
                         Directory.Delete(folder, True)
                         Answer("OK", "OK", "No")
                         frm.MnuStore_Save.PerformClick()
                         Assert.All(MyShopNew.Prodlst, Sub(l) Assert.NotNull(l.Produit))
                         Assert.All(MyShopNew.Produits, Sub(p) Assert.NotNull(p.Rayon))
                     End Sub)
        Assert.Contains(Translate("save"), Dialogs(0))
        ' LastOpenedMag records Second, the last file that opened, and not Broken.spdcd, which
        ' failed.
        Assert.Equal(Path.Combine(folder, "Second.spdcd"), Setting("LastOpenedMag"))
    End Sub

End Class
