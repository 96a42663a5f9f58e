Imports Microsoft.Win32

Public Class StartTests

    <Fact>
    Public Sub StartOpensTheShopNamedOnTheCommandLineElseTheLastOne()
        Dim folder As String = NewFolder()
        ResetSettings()
        Dim last As String = MakeShop(folder, "Last")
        Dim named As String = MakeShop(folder, "Named")
        ' True forces LastOpenedMag to hold the path of "Last".
        GetSetCreateRegistryKeyValue("LastOpenedMag", last, REGKEYS.HKCU, SettingsKey, True)

        ' With no argument the last opened shop loads. With a path, that file loads instead, on
        ' the shopping-list menu, with each aisle followed by its products.
        Run({}, Sub(frm) Assert.Equal("Last", MyShopNew.Name))
        Run({named}, Sub(frm)
                         Assert.Equal("Named", MyShopNew.Name)
                         Assert.Same(Field(Of MainMenu)(frm, "MainMenuShoppingList"), frm.Menu)
                         Dim list As SenseListControl = frm.senseListCtrl
                         Assert.Equal({"Fruits", "Banana", "Dairy", "Milk"}, Items(list).Select(Function(i) i.Name).ToArray)
                     End Sub)

        ' Start also registers the file type's open command. It must end with a quoted %1 so that
        ' a path with spaces arrives as one argument.
        Using command As RegistryKey = Registry.ClassesRoot.OpenSubKey("IxraZo.ShopFile\Shell\open\command")
            Assert.EndsWith("""%1""", CStr(command.GetValue("")))
        End Using

    End Sub

    <Fact>
    Public Sub StartShowsTheCatalogWhenTheListIsEmpty()
        ResetSettings()
        ' With False, MakeShop leaves the list empty, so the form starts on the catalog and shows
        ' only the aisles.
        Dim file As String = MakeShop(NewFolder(), "Empty", False)
        Run({file}, Sub(frm)
                        Assert.Same(Field(Of MainMenu)(frm, "MainMenuCatalog"), frm.Menu)
                        Assert.Equal({"Fruits", "Dairy"}, Items(frm.senseListCtrl).Select(Function(i) CType(i, SensePanelMoreItem).PrimaryText).ToArray)
                    End Sub)
    End Sub

End Class
