Imports System.IO

Public Class SettingsTests

    <Fact>
    Public Sub SettingsGoToTheRegistryAndTheShopAndTheDisplayFollows()
        ' FontSize starts at 10, so a final value of "12" proves that the settings form wrote it.
        ResetSettings("FontSize", "10")
        Dim savePath As String = Setting("SavePath")
        ' A "sub" folder under SavePath gives the folder picker something to choose. Choosing it
        ' must make SavePath that subfolder.
        Directory.CreateDirectory(Path.Combine(savePath, "sub"))
        Dim shopFile As String = MakeShop(NewFolder())
        Run({shopFile}, Sub(frm)
                            ' The handler acts only on FrmSettings and returns False for any other
                            ' form. It works through the general, Web and mystore pages in turn,
                            ' then closes the form.
                            AnswerWith(Function(f)
                                           If Not TypeOf f Is FrmSettings Then Return False
                                           Dim list As SenseListControl = Field(Of SenseListControl)(f, "senseListCtrl")
                                           Tap(list, ItemNamed(list, "general"))
                                           ' The number 12 is set before FontSize is tapped, so it
                                           ' is the value the number prompt returns for that
                                           ' setting.
                                           NumberBox(12)
                                           Tap(list, ItemNamed(list, "FontSize"))
                                           Tap(list, ItemNamed(list, "SavePath"))
                                           Dim picker As ctlFileSelect = Field(Of ctlFileSelect)(f, "FileSelect")
                                           Dim folders As SenseListControl = Field(Of SenseListControl)(picker, "senseFileList")
                                           Tap(folders, ItemNamed(folders, "sub"))
                                           ' MnuBack leaves the page that is open, going back to
                                           ' the list of sections before the next one is picked.
                                           Field(Of MenuItem)(f, "MnuBack").PerformClick()

                                           Tap(list, ItemNamed(list, "Web"))
                                           CType(ItemNamed(list, "WebUserName"), SensePanelTextboxItem).Text = "alice"
                                           CType(ItemNamed(list, "WebPassword"), SensePanelMaskedEditItem).Value = "secret"
                                           ' Tapping with True ticks MsgChecking, which must be
                                           ' stored as "True".
                                           Tap(list, ItemNamed(list, "MsgChecking"), True)
                                           Field(Of MenuItem)(f, "MnuBack").PerformClick()

                                           Tap(list, ItemNamed(list, "mystore"))
                                           ' The mystore page edits the open shop and not the
                                           ' registry. Its name and font size must land on
                                           ' MyShopNew and mark it as needing a save.
                                           CType(ItemNamed(list, "LocalStore.Name"), SensePanelTextboxItem).Text = "Renamed"
                                           NumberBox(14)
                                           Tap(list, ItemNamed(list, "LocalStore.FontSize"))
                                           f.Close()
                                           Return True
                                       End Function)
                            frm.Mnushopping_settings.PerformClick()
                            Assert.Equal("Renamed", MyShopNew.Name)
                            Assert.Equal(14.0F, MyShopNew.FontSize)
                            Assert.True(MyShopNew.NeedToSave)
                            ' Font size 14 from the shop also sets the large panel font, so the
                            ' display follows the shop setting.
                            Assert.Equal(14.0F, DrawingCE.SenseFontSizes.Panel_Large)
                            Answer("No")
                        End Sub)
        ' These checks run after the form has closed and read the registry directly.
        Assert.Equal("12", Setting("FontSize"))
        Assert.Equal(Path.Combine(savePath, "sub"), Setting("SavePath"))
        Assert.Equal("alice", Setting("WebUserName"))
        ' The stored password must differ from the typed text. Reading it through
        ' GetSetCreateRegistryKeyValue with an empty default must still return the typed text.
        Assert.NotEqual("secret", Setting("WebPassword"))
        Assert.Equal("secret", GetSetCreateRegistryKeyValue("WebPassword", "", REGKEYS.HKCU, SettingsKey))
        Assert.Equal("True", Setting("MsgChecking"))
    End Sub

    <Fact>
    Public Sub PicturesComeFromThePictureFolderOrTheWebViewOrAreCleared()
        ResetSettings()
        Dim shopFile As String = MakeShop(NewFolder())
        ' The shop's BitmapDir is the picture folder. A PNG and a text file go there, and the
        ' picker must list only ".." and the PNG.
        Dim pictures As String = OpenShop(shopFile).BitmapDir
        Using bmp As New Bitmap(4, 4)
            bmp.Save(Path.Combine(pictures, "pic.png"), Imaging.ImageFormat.Png)
        End Using
        File.WriteAllText(Path.Combine(pictures, "notes.txt"), "not a picture")
        ' This folder is where the web view's picture is expected. The handler below drops a file
        ' there, and the folder must be gone by the end of the test.
        Dim webFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "temp_spdcd_bmp")
        Run({shopFile}, Sub(frm)
                            Dim list As SenseListControl = frm.senseListCtrl
                            Tap(list, ItemNamed(list, "Banana"))
                            ' The edit helper registers a handler that runs the given steps on the
                            ' item form. Because AndAlso stops early, OK is pressed only when the
                            ' steps return True. The helper then opens the editor on Banana, the
                            ' item tapped just above.
                            Dim edit As Action(Of Func(Of FrmSpdcdItem, Boolean)) =
                                Sub(steps)
                                    AnswerWith(Function(f) TypeOf f Is FrmSpdcdItem AndAlso steps(CType(f, FrmSpdcdItem)) AndAlso Press(f, "OK"))
                                    frm.MnuShopping_Edit.PerformClick()
                                End Sub
                            edit(Function(f)
                                     Click(f.PictureBoxImgItm)
                                     Dim files As ListView = Field(Of ctlFileSelect)(f, "FileSelect").ListViewFileList
                                     Assert.Equal({"..", "pic.png"}, files.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray)
                                     files.Items(1).Selected = True
                                     Return f.LabelBmpFilename.Text = "pic.png"
                                 End Function)
                            Dim banane As Produit = MyShopNew.Produits.Single(Function(p) p.Nom = "Banana")
                            Assert.Equal("pic.png", banane.ImgSrc)
                            Assert.Equal(Path.Combine(pictures, "pic.png"), GetImgSrcPath(banane))

                            ' Cancelling the picker must keep the picture already chosen.
                            edit(Function(f)
                                     Click(f.PictureBoxImgItm)
                                     Field(Of Button)(Field(Of ctlFileSelect)(f, "FileSelect"), "senseButtonCancel").PerformClick()
                                     Return f.LabelBmpFilename.Text = "pic.png"
                                 End Function)
                            Assert.Equal("pic.png", banane.ImgSrc)

                            ' The second radio option clears the picture, and ImgSrc becomes
                            ' Nothing.
                            edit(Function(f)
                                     Click(Field(Of Control)(f, "senseRadioControl2"))
                                     Return f.PictureBoxImgItm.Image Is Nothing
                                 End Function)
                            Assert.Null(banane.ImgSrc)

                            edit(Function(f)
                                     AnswerWith(Function(web)
                                                    If Not TypeOf web Is FrmWeb Then Return False
                                                    ' The file is copied before the web form closes, so
                                                    ' it is already there when the item form takes over
                                                    ' again.
                                                    File.Copy(Path.Combine(pictures, "pic.png"), Path.Combine(webFolder, "download.png"))
                                                    web.Close()
                                                    Return True
                                                End Function)
                                     Click(Field(Of Control)(f, "SenseRadioControl3"))
                                     Return f.LabelBmpFilename.Text = "Banana.png"
                                 End Function)
                            ' The web picture is saved in the picture folder under the product's
                            ' name, Banana.png.
                            Assert.Equal("Banana.png", banane.ImgSrc)
                            Assert.True(File.Exists(Path.Combine(pictures, "Banana.png")))
                            Assert.False(Directory.Exists(webFolder))
                            Answer("No")
                        End Sub)
        ' Every dialog must have had a prepared answer. An entry starting with "unanswered" would
        ' mark one that had none.
        Assert.DoesNotContain(Dialogs, Function(d) d.StartsWith("unanswered"))
    End Sub

End Class
