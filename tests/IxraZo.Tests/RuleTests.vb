Imports System.IO
Imports System.Xml.Serialization
Imports Microsoft.Win32

''' <summary>The rules the jobs rest on: settings, transfers and the shop file's links.</summary>
Public Class RuleTests

    ''' <summary>
    ''' The first read of a missing value stores the given default and returns it as text. Later
    ''' reads keep the stored value unless the fifth argument is True, which overwrites it. So the
    ''' False default at this read is ignored, the forced write turns the value to "False", and the
    ''' True default after it no longer applies.
    ''' </summary>
    <Fact>
    Public Sub RegistryValuesAreCreatedOnFirstReadKeptThenOverwrittenWhateverTheNameCase()
        ResetSettings()
        Assert.Equal("True", GetSetCreateRegistryKeyValue("compressData", True, REGKEYS.HKCU, SettingsKey))
        Assert.Equal("True", Setting("compressData"))
        Assert.Equal("True", GetSetCreateRegistryKeyValue("compressData", False, REGKEYS.HKCU, SettingsKey))
        Assert.Equal("False", GetSetCreateRegistryKeyValue("CompressData", False, REGKEYS.HKCU, SettingsKey, True))
        Assert.Equal("False", GetSetCreateRegistryKeyValue("COMPRESSDATA", True, REGKEYS.HKCU, SettingsKey))
        ' A missing name read with a Nothing default comes back empty and gives no error.
        Assert.Equal("", GetSetCreateRegistryKeyValue("Missing", Nothing, REGKEYS.HKCU, SettingsKey))
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(SettingsKey)
            ' Registry value names ignore case, so the three spellings above must all have written
            ' to one value and not created three.
            Assert.Single(key.GetValueNames(), Function(n) n.ToLower = "compressdata")
        End Using
    End Sub

    <Fact>
    Public Sub FailedDownloadsAndPostsAreReportedAsFalseWithTheirError()
        Dim target As String = Path.Combine(NewFolder(), "file")
        Dim status As New Label
        ' Nothing answers on port 9 of the local host, so the download and the post both fail
        ' without touching the network.
        Assert.False(DownloadFile("http://localhost:9/none", target, status))
        ' A failed download writes the translated failure text to the status label.
        Assert.StartsWith(Translate("downloading_failed"), status.Text)
        Dim reply As String = ""
        Dim fields As New Specialized.NameValueCollection From {{"user", "x"}}
        Assert.False(PostFormToRemoteUrl("http://localhost:9/none", fields, Nothing, reply))
        ' A failed post returns False and leaves an error text in reply.
        Assert.NotEqual("", reply)
    End Sub

    <Fact>
    Public Sub OpeningRelinksListLinesProductsAndAislesByKey()
        ResetSettings()
        ' Opening rebuilds the object links from the stored keys. The list line must hold the very
        ' Produit instance in Produits, and the product must hold the very Rayon instance in
        ' Rayons, not equal copies.
        Dim shop As NewShop = OpenShop(MakeShop(NewFolder()))
        Dim milk As Produit = shop.Produits.Single(Function(p) p.Nom = "Milk")
        Assert.Same(milk, shop.Prodlst.Single(Function(l) l.Qte = "1").Produit)
        Assert.Same(shop.Rayons.Single(Function(r) r.Nom = "Dairy"), milk.Rayon)
        Assert.Equal(1.0F, shop.Prodlst(1).GetCost)
    End Sub

    <Fact>
    Public Sub FilesOlderThanVersion16AreLinkedByNameAndGetKeys()
        ResetSettings()
        ' A ListVersionGen under 16 marks a file whose links go by name. Each nested Produit and
        ' Rayon built here is a separate instance with only Nom set, so the Same checks prove that
        ' Open swapped them for the shop's own objects found by name.
        Dim old As New NewShop With {.Name = "Old", .ListVersionGen = "1.0.0.0"}
        old.Rayons.AddRange({New Rayon With {.Nom = "Fruits"}, New Rayon With {.Nom = "Dairy"}})
        old.Produits.AddRange({New Produit With {.Nom = "Banana", .Rayon = New Rayon With {.Nom = "Fruits"}},
                               New Produit With {.Nom = "Milk", .Rayon = New Rayon With {.Nom = "Dairy"}}})
        old.Prodlst.Add(New ProdList With {.Produit = New Produit With {.Nom = "Milk"}, .Qte = "2"})
        Dim shopFile As String = Path.Combine(NewFolder(), "Old.spdcd")
        Using stream As New FileStream(shopFile, FileMode.Create)
            Call New XmlSerializer(GetType(NewShop)).Serialize(stream, old)
        End Using

        Dim shop As NewShop = New NewShop().Open(shopFile)
        ' Keys are given in list order from 1: Fruits 1 and Dairy 2, Banana 1 and Milk 2. Milk's
        ' KeyRayon then takes Dairy's key, 2.
        Assert.Equal({1, 2}, shop.Rayons.Select(Function(r) r.KeyRayon).ToArray)
        Assert.Equal({1, 2}, shop.Produits.Select(Function(p) p.KeyProduit).ToArray)
        Dim milk As Produit = shop.Produits(1)
        Assert.Same(shop.Rayons(1), milk.Rayon)
        Assert.Equal(2, milk.KeyRayon)
        Assert.Same(milk, shop.Prodlst.Single.Produit)
    End Sub

    <Fact>
    Public Sub DuplicateProductKeysAreRenumberedOnOpen()
        ResetSettings()
        Dim shopFile As String = MakeShop(NewFolder())
        ' The replacement gives the second product key 1, the same as the first. The four products
        ' were keyed 1 to 4, so the expected {1, 5, 3, 4} keeps the first 1 and gives the
        ' duplicate one more than the highest key, 4.
        File.WriteAllText(shopFile, File.ReadAllText(shopFile).Replace("<KeyProduit>2</KeyProduit>", "<KeyProduit>1</KeyProduit>"))
        Dim shop As NewShop = OpenShop(shopFile)
        Assert.Equal({1, 5, 3, 4}, shop.Produits.Select(Function(p) p.KeyProduit).ToArray)
    End Sub

End Class
