''' <summary>
''' Starts the application and holds its shared state. Main expands any compressed French and
''' English resource satellite assemblies beside the executable and registers the executable as the
''' open command for two file classes. It then picks a shop file from the command line or the
''' LastOpenedMag registry value and shows FrmStart modally. CheckForUpdate arms UpdateTimer, whose
''' Tick handler downloads a version descriptor, compares it with GetVersion and may download and
''' start a newer CAB. InitDefaultObjects fills the shared MyShopNew with sample data that the Tri*
''' comparison functions order by Ordre, and export toggles the Export flag and thumbnail of list
''' rows.
''' </summary>
Module MdlStart

    ''' <summary>
    ''' Shared NewShop instance that InitDefaultObjects fills and the other methods read. It is
    ''' created when the module loads, so it is not Nothing unless something reassigns it.
    ''' </summary>
    Public MyShopNew As New NewShop

    ''' <summary>
    ''' coredll is the Windows CE system library that exports keybd_event.
    ''' </summary>
    Public Declare Sub keybd_event Lib "coredll" _
        (ByVal bVk As Byte, ByVal bScan As Byte, _
        ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)

    Friend CurrentSelectedItem As StedySoft.SenseSDK.SenseListControl.ISenseListItem
    Public HandleInputPanel As Boolean = True
    Public Const PC_WINDOW_WIDTH As Integer = 300
    Public Const PC_WINDOW_HEIGHT As Integer = 350
    Public oldBmpPath As String = ""
    ''' <summary>
    ''' Declared WithEvents so that UpdateTimer_Tick handles it. CheckForUpdate only enables it, and
    ''' the Tick handler disables it again, so each arming produces at most one check.
    ''' </summary>
    Private WithEvents UpdateTimer As Timer = New Timer
    Public FillingInProgress As Boolean = False
    ''' <summary>
    ''' Control whose Text shows update progress. Each status write in UpdateTimer_Tick first tests
    ''' it for Nothing, so leaving it unset only hides those messages.
    ''' </summary>
    Public IhmObject As Control
    Public Sub Main(ByVal args() As String)
        Dim ressourcefr As String
        Dim ressourcegb As String

        ' Any exception while unpacking is caught and ignored, so startup continues with whatever
        ' resource assemblies are already present.
        Try
            Dim assembly As Reflection.Assembly = System.Reflection.Assembly.GetCallingAssembly
            Dim maFile As String = assembly.ManifestModule.FullyQualifiedName
            Dim monFileInfo As System.IO.FileInfo = New System.IO.FileInfo(maFile)
            ' The folder of the calling assembly's manifest module is taken as the install folder,
            ' and both culture subfolders are built from it.
            Dim monDossier As String = monFileInfo.Directory.FullName
            Dim pathFRdll As String = monDossier + "\fr\IxraZo.resources.dll"
            Dim pathGBdll As String = monDossier + "\en\IxraZo.resources.dll"
            ressourcefr = monDossier + "\fr\frIxraZo.resources.gz"
            ressourcegb = monDossier + "\en\enIxraZo.resources.gz"
            ' Each archive is expanded into the resources.dll of its culture folder and then
            ' deleted, so the work is done once. If Uncompress throws, the Delete is skipped and
            ' the archive stays for the next start. The English block is then also skipped,
            ' because control jumps to the Catch.
            If System.IO.File.Exists(ressourcefr) Then
                MdlFunctions.Uncompress(ressourcefr, pathFRdll)
                System.IO.File.Delete(ressourcefr)
            End If
            If System.IO.File.Exists(ressourcegb) Then
                MdlFunctions.Uncompress(ressourcegb, pathGBdll)
                System.IO.File.Delete(ressourcegb)
            End If
        Catch ex As Exception
        End Try

        Dim MyShopFileToOpen As String

        'register .spdcd file
        Dim filenameMag, path, cmd_line_reg_item1 As String
        path = """" & System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase.ToString() & """"
        filenameMag = """%1"""

        cmd_line_reg_item1 = path & " " & filenameMag

        Dim RegKey As String = "IxraZo.KeyFile\shell\open\command"
        ' Both file classes get the same open command on every start. Throughout this module, the
        ' calls that pass True as the last argument discard the result, while the calls that pass
        ' False use the returned value.
        MdlFunctions.GetSetCreateRegistryKeyValue("Default", cmd_line_reg_item1, MdlFunctions.REGKEYS.HKCR, RegKey, True)

        RegKey = "IxraZo.ShopFile\Shell\open\command"
        MdlFunctions.GetSetCreateRegistryKeyValue("Default", cmd_line_reg_item1, MdlFunctions.REGKEYS.HKCR, RegKey, True)

        'FirsTimeRun RAZ
        MdlFunctions.GetSetCreateRegistryKeyValue("FirstTimeRun", CStr(0), MdlFunctions.REGKEYS.HKCU, "SoftWare\IxraZo", True)

        'if the app was triggered by double clic on file with ".spdcd" extension
        MyShopFileToOpen = ""
        ' AndAlso short-circuits, so args(0) is only read once args is known to be non-Nothing and
        ' non-empty. An argument is accepted only when it names an existing file whose Extension
        ' equals ".spdcd".
        If Not (args Is Nothing) AndAlso Not args.Length = 0 AndAlso System.IO.File.Exists(args(0).ToString) Then
            Dim fichier As New IO.FileInfo(args(0).ToString)
            If fichier.Extension = ".spdcd" Then MyShopFileToOpen = args(0).ToString
        End If
        ' With no usable argument, the stored LastOpenedMag value is used. FrmStart receives it as
        ' returned, even if it is empty.
        If MyShopFileToOpen = "" Then
            MyShopFileToOpen = MdlFunctions.GetSetCreateRegistryKeyValue("LastOpenedMag", "", MdlFunctions.REGKEYS.HKCU, "SoftWare\IxraZo", False)
        End If
        ' Main stays here until the start dialog closes, so that dialog spans the application's
        ' run.
        FrmStart.ShowDialog(MyShopFileToOpen)
    End Sub
    ''' <summary>
    ''' Automatic checks are throttled to one per week through the LastCheckUpDate registry value. A
    ''' manual call (Automatic = False) skips the throttle and fires the timer almost at once.
    ''' </summary>
    Public Sub CheckForUpdate(Optional ByVal Automatic As Boolean = True)
        Dim lastCheckDateTime, LastCheckDateRaw As String
        Dim LastCheckDate As DateTime
        Try
            If Automatic Then
                LastCheckDateRaw = MdlFunctions.GetSetCreateRegistryKeyValue("LastCheckUpDate", CDate("1999-09-09"), MdlFunctions.REGKEYS.HKCU, "SoftWare\IxraZo", False)
                ' An empty stored value falls back to a fixed old date, which makes the day
                ' difference large and arms a check. A value that DateTime.Parse rejects throws,
                ' the Catch swallows it, and no check is armed.
                If LastCheckDateRaw <> "" Then
                    LastCheckDate = DateTime.Parse(LastCheckDateRaw)
                Else
                    LastCheckDate = CDate("1999-09-09")
                End If
                Dim DateDuJourr As DateTime = DateTime.Today
                ' Days counts whole days between today and the last check. For example, a last
                ' check 8 days ago gives 8, which is greater than 7, so a check runs. A last check
                ' exactly 7 days ago gives 7, and no check runs.
                lastCheckDateTime = (DateDuJourr - LastCheckDate).Days
                If lastCheckDateTime > 7 Then
                    With UpdateTimer
                        ' The Timer interval is in milliseconds, so the automatic check starts 30
                        ' seconds after being armed. This leaves the start form time to appear
                        ' first.
                        .Interval = 30000
                        .Enabled = True
                    End With
                End If
            Else
                With UpdateTimer
                    ' A 1 ms interval makes the manual check run on the next timer message, from
                    ' the UI thread.
                    .Interval = 1
                    .Enabled = True
                End With
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Builds sample data in MyShopNew: 11 Rayon objects, 15 Produit objects and 6 ProdList
    ''' entries. Each call appends to the existing collections without clearing them.
    ''' </summary>
    Public Sub InitDefaultObjects()
        ' VB array bounds are upper indices, so aRayon holds 11 elements (0 to 10) and aProduit
        ' holds 15 elements (0 to 14). Each UBound loop below walks all of them.
        Dim aRayon(10) As Rayon
        Dim aProduit(14) As Produit, i As Int16, Prd As ProdList
        For i = 0 To UBound(aRayon)
            aRayon(i) = New Rayon
            ' Ordre is the loop index, and the Tri* functions sort on it. For example, "Fruits et
            ' légumes" (0) sorts before "Petit déjeuner" (10).
            aRayon(i).Ordre = i
            Select Case i
                Case 0 : aRayon(i).Nom = "Fruits et légumes"
                Case 1 : aRayon(i).Nom = "Poissonnerie"
                Case 2 : aRayon(i).Nom = "Boucherie"
                Case 3 : aRayon(i).Nom = "Surgelés"
                Case 4 : aRayon(i).Nom = "Charcuterie"
                Case 5 : aRayon(i).Nom = "Crèmerie"
                Case 6 : aRayon(i).Nom = "Fromagerie"
                Case 7 : aRayon(i).Nom = "Toilette"
                Case 8 : aRayon(i).Nom = "Huile Vinaigre sauces"
                Case 9 : aRayon(i).Nom = "Blé, Riz"
                Case 10 : aRayon(i).Nom = "Petit déjeuner"
            End Select
            ' All Rayon objects must be added before the product loop, because each product
            ' resolves its Rayon by name from MyShopNew.Rayons. The names passed there must match
            ' the names set here.
            MyShopNew.Rayons.Add(aRayon(i))
        Next

        For i = 0 To UBound(aProduit)
            aProduit(i) = New Produit
            Select Case i
                Case 0
                    aProduit(i).Nom = "banane"
                    ' The product's Rayon comes from GetRInColl, which is given the Rayon's name
                    ' and MyShopNew.Rayons.
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Fruits et légumes", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = "banane.gif"
                    aProduit(i).Unite = "kg"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 0.99F
                Case 1
                    aProduit(i).Nom = "sucre"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Petit déjeuner", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = "sucre.jpg"
                    aProduit(i).Unite = "kg"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 1.55F
                Case 2
                    aProduit(i).Nom = "café"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Petit déjeuner", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = "cafe.jpg"
                    aProduit(i).Unite = "paquet"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 2.76F
                Case 3
                    aProduit(i).Nom = "poisson"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Poissonnerie", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = ""
                    aProduit(i).Unite = "kg"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 17.99F
                Case 4
                    aProduit(i).Nom = "jambon"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Charcuterie", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = ""
                    aProduit(i).Unite = "kg"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 10.0
                Case 5
                    aProduit(i).Nom = "Yaourts"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Crèmerie", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = "yaourt.gif"
                    aProduit(i).Unite = "pack de 12"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 3.55F
                Case 6
                    aProduit(i).Nom = "Morbier"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Fromagerie", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = "fromages.jpg"
                    aProduit(i).Unite = "kg"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 15.9F
                Case 7
                    aProduit(i).Nom = "Dentifrice"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Toilette", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = ""
                    aProduit(i).Unite = "tube"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 3.55F
                Case 8
                    aProduit(i).Nom = "Huile d'olive"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Huile Vinaigre sauces", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = "huile olive.jpg"
                    aProduit(i).Unite = "Bout."
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 7.55F
                Case 9
                    aProduit(i).Nom = "Farine"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Blé, Riz", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = "farine.jpg"
                    aProduit(i).Unite = "kg"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 0.95F
                Case 10
                    aProduit(i).Nom = "Thé"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Petit déjeuner", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = "thé.jpg"
                    aProduit(i).Unite = "boite"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 2.8F
                Case 11
                    aProduit(i).Nom = "Lait"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Petit déjeuner", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = "lait2.jpg"
                    aProduit(i).Unite = "litre"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 0.56F
                Case 12
                    aProduit(i).Nom = "Bière"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Petit déjeuner", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = "biere.gif"
                    aProduit(i).Unite = "pack de 6"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 3.98F
                Case 13
                    aProduit(i).Nom = "Eau"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Petit déjeuner", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = "eau.jpg"
                    aProduit(i).Unite = "pack de 6"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 2.75F
                Case 14
                    aProduit(i).Nom = "Poireau"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Fruits et légumes", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = "poireau.gif"
                    aProduit(i).Unite = "kg"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 9.5F
                Case 15
                    aProduit(i).Nom = "Poulet"
                    aProduit(i).Rayon = MyShopNew.GetRInColl("Boucherie", MyShopNew, -1, True, MyShopNew.Rayons)
                    aProduit(i).ImgSrc = ""
                    aProduit(i).Unite = "kg"
                    aProduit(i).QuantiteBase = 1.0F
                    aProduit(i).Prix = 10.5F
            End Select
            ' Products are appended in index order. If Produits was empty before the call,
            ' Produits(i) is aProduit(i): 0 is banane, 2 is café, 5 is Yaourts, 6 is Morbier, 9 is
            ' Farine and 14 is Poireau.
            MyShopNew.Produits.Add(aProduit(i))
        Next

        ' Each list entry gets its own ProdList object referring to a product already in Produits,
        ' so editing the entry's Produit edits the catalogue product.
        Prd = New ProdList
        With Prd
            .Produit = MyShopNew.Produits(0)
            .Qte = 1
        End With
        MyShopNew.Prodlst.Add(Prd)

        Prd = Nothing
        Prd = New ProdList
        With Prd
            .Produit = MyShopNew.Produits(2)
            .Qte = 1
        End With
        MyShopNew.Prodlst.Add(Prd)

        Prd = Nothing
        Prd = New ProdList
        With Prd
            .Produit = MyShopNew.Produits(6)
            ' Qte can be fractional. Here it is 0.2 of Morbier, whose Unite is kg.
            .Qte = 0.2
        End With
        MyShopNew.Prodlst.Add(Prd)

        Prd = Nothing
        Prd = New ProdList
        With Prd
            .Produit = MyShopNew.Produits(5)
            .Qte = 1
        End With
        MyShopNew.Prodlst.Add(Prd)

        Prd = Nothing
        Prd = New ProdList
        With Prd
            .Produit = MyShopNew.Produits(9)
            .Qte = 1
        End With
        MyShopNew.Prodlst.Add(Prd)

        Prd = Nothing
        Prd = New ProdList
        With Prd
            .Produit = MyShopNew.Produits(14)
            .Qte = 0.2
        End With
        MyShopNew.Prodlst.Add(Prd)
    End Sub
    ''' <summary>
    ''' Returns the full primary-screen size, not the PC_WINDOW_WIDTH/HEIGHT constants.
    ''' </summary>
    Public Function DefaultwindowSize() As Size
        Return New Size(Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height)
    End Function
    ''' <summary>
    ''' Comparison delegate for sorting ProdList items. Nothing entries sort first, then items order
    ''' by their product's Rayon.Ordre, then by Produit.Ordre. For example, banane (Rayon Ordre 0)
    ''' against café (Ordre 10) returns -1. Both items must have a Produit, and when x's product has
    ''' a Rayon, y's product must have one too.
    ''' </summary>
    Public Function TriDesCourses(ByVal x As ProdList, ByVal y As ProdList) As Integer
        Dim tmp As Integer
        If x Is Nothing Then
            If y Is Nothing Then
                Return 0
            Else
                Return -1
            End If
        Else
            If y Is Nothing Then
                Return 1
            Else
                ' When x's product has no Rayon, the result is 0 or -1 from the Rayon check alone,
                ' and product Ordre is not consulted.
                If x.Produit.Rayon Is Nothing Then
                    If y.Produit.Rayon Is Nothing Then
                        Return 0
                    Else
                        Return -1
                    End If
                Else
                    tmp = x.Produit.Rayon.Ordre.CompareTo(y.Produit.Rayon.Ordre)
                    If tmp <> 0 Then Return tmp
                    Return x.Produit.Ordre.CompareTo(y.Produit.Ordre)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Orders Rayon objects by Ordre, with Nothing first. Two Rayon objects with equal Ordre
    ''' compare as 0.
    ''' </summary>
    Public Function TriDesRayons(ByVal x As Rayon, ByVal y As Rayon) As Integer
        Dim tmp As Integer
        If x Is Nothing Then
            If y Is Nothing Then
                Return 0
            Else
                Return -1
            End If
        Else
            If y Is Nothing Then
                Return 1
            Else
                tmp = x.Ordre.CompareTo(y.Ordre)
                If tmp <> 0 Then Return tmp
                Return x.Ordre.CompareTo(y.Ordre)
            End If
        End If
    End Function
    ''' <summary>
    ''' Orders products by Rayon.Ordre, then by name using culture-sensitive String.CompareTo. For
    ''' example, Lait and Thé both sit in Ordre 10 and are ordered by Nom. A product without a Rayon
    ''' sorts first, and y must have a Rayon whenever x does.
    ''' </summary>
    Public Function TriDesPrAlpha(ByVal x As Produit, ByVal y As Produit) As Integer
        Dim tmp As Integer
        If x Is Nothing Then
            If y Is Nothing Then
                Return 0
            Else
                Return -1
            End If
        Else
            If y Is Nothing Then
                Return 1
            Else
                If x.Rayon Is Nothing Then
                    If y.Rayon Is Nothing Then
                        Return 0
                    Else
                        Return -1
                    End If
                Else
                    tmp = x.Rayon.Ordre.CompareTo(y.Rayon.Ordre)
                    If tmp <> 0 Then Return tmp
                    Return x.Nom.CompareTo(y.Nom)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Same ordering as TriDesPrAlpha, except that ties within a Rayon are broken by Produit.Ordre
    ''' instead of by name.
    ''' </summary>
    Public Function TriDesPr(ByVal x As Produit, ByVal y As Produit) As Integer
        Dim tmp As Integer
        If x Is Nothing Then
            If y Is Nothing Then
                Return 0
            Else
                Return -1
            End If
        Else
            If y Is Nothing Then
                Return 1
            Else
                If x.Rayon Is Nothing Then
                    If y.Rayon Is Nothing Then
                        Return 0
                    Else
                        Return -1
                    End If
                Else
                    tmp = x.Rayon.Ordre.CompareTo(y.Rayon.Ordre)
                    If tmp <> 0 Then Return tmp
                    Return x.Ordre.CompareTo(y.Ordre)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Toggles the Export flag of either the focused row or all rows, and shows the export icon
    ''' while the flag is set. When OnlySelected is set, first and last are both the focused index,
    ''' so the loop runs once.
    ''' </summary>
    Public Sub export(ByVal OnlySelected As Boolean, ByVal lView As StedySoft.SenseSDK.SenseListControl)
        Dim myItem As StedySoft.SenseSDK.SensePanelCheckboxItem
        Dim obj As Object
        Dim myPr As ProdList
        Dim myPrG As Produit
        Dim i, first, last As Integer
        Dim oProd As Boolean = False
        If OnlySelected Then
            ' An empty list returns before FocusedItem is read.
            If lView.Count = 0 Then Exit Sub
            first = lView.FocusedItem.Index
            last = lView.FocusedItem.Index
        Else
            first = 0
            last = lView.Count - 1
        End If
        ' BeginUpdate and EndUpdate bracket the loop so the list redraws once rather than once per
        ' changed thumbnail.
        lView.BeginUpdate()
        For i = first To last
            obj = lView.Item(i)
            ' The exact-type comparison skips rows of any other type, including subclasses of
            ' SensePanelCheckboxItem.
            If obj.GetType Is GetType(StedySoft.SenseSDK.SensePanelCheckboxItem) Then
                myItem = CType(obj, StedySoft.SenseSDK.SensePanelCheckboxItem)
                ' A row's Tag is either a shopping-list entry (ProdList) or a catalogue product
                ' (Produit). oProd chooses which object's Export flag is toggled.
                If myItem.Tag.GetType Is GetType(ProdList) Then
                    oProd = True
                ElseIf myItem.Tag.GetType Is GetType(Produit) Then
                    oProd = False
                End If
                If oProd Then
                    myPr = CType(myItem.Tag, ProdList)
                    If myPr.Export = False Then
                        myPr.Export = True
                        With myItem
                            .Thumbnail = My.Resources.export
                        End With
                    Else
                        myPr.Export = False
                        With myItem
                            .Thumbnail = Nothing
                            ' Clearing Thumbnail and setting IThumbnail restores the product
                            ' picture. If the image file is missing, getIImageFromFile returns
                            ' Nothing and the row shows no image.
                            .IThumbnail = getIImageFromFile(GetImgSrcPath(myPr.Produit))
                        End With
                    End If
                Else
                    myPrG = CType(myItem.Tag, Produit)
                    If myPrG.Export = False Then
                        myPrG.Export = True
                        With myItem
                            .Thumbnail = My.Resources.export
                        End With
                    Else
                        myPrG.Export = False
                        With myItem
                            .Thumbnail = Nothing
                            .IThumbnail = getIImageFromFile(GetImgSrcPath(myPrG))
                        End With
                    End If
                End If
            End If
        Next
        lView.EndUpdate()
    End Sub
    ''' <summary>
    ''' Returns Nothing when the file does not exist or when the imaging call throws, so callers
    ''' must accept a missing image.
    ''' </summary>
    Public Function getIImageFromFile(ByVal resource As String) As Microsoft.Drawing.IImage
        Dim Iimg As Microsoft.Drawing.IImage = Nothing
        If IO.File.Exists(resource) Then
            Try

                Microsoft.Drawing.ImagingFactory.GetImaging.CreateImageFromFile(resource, Iimg)
            Catch ex As Exception
                Iimg = Nothing
            End Try

        End If
        Return Iimg
    End Function
    ''' <summary>
    ''' Builds an image from an embedded manifest resource. Only Length bytes of GetBuffer are
    ''' passed, because the underlying buffer can be longer than the stream's content.
    ''' BufferDisposalFlag.None leaves the buffer owned by the stream, which Using disposes.
    ''' </summary>
    Private Function getIImageFromResource(ByVal resource As String) As Microsoft.Drawing.IImage
        Dim Iimg As Microsoft.Drawing.IImage = Nothing
        Using str As IO.MemoryStream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(resource)
            Microsoft.Drawing.ImagingFactory.GetImaging().CreateImageFromBuffer(str.GetBuffer(), Convert.ToUInt32(str.Length), Microsoft.Drawing.BufferDisposalFlag.None, Iimg)
        End Using
        Return Iimg
    End Function

    Private Sub UpdateTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UpdateTimer.Tick
        ' Disabling first stops the timer from firing again while the dialogs and downloads below
        ' run.
        UpdateTimer.Enabled = False
        ' When the AskForOnline setting reads as True, the user must confirm first. Answering No
        ' returns before LastCheckUpDate is written, so the next automatic check asks again.
        If MdlFunctions.GetSetCreateRegistryKeyValue("AskForOnline", CStr(True), MdlFunctions.REGKEYS.HKCU, "SoftWare\IxraZo", False) Then
            Dim result As DialogResult = StedySoft.SenseSDK.DrawingCE.SenseAPIs.SenseMessageBox.Show(MdlFunctions.Translate("update_checking") & "?", MdlFunctions.Translate("downloading"), StedySoft.SenseSDK.SenseMessageBoxButtons.YesNo)
            If result = Windows.Forms.DialogResult.No Then Exit Sub
        End If
        Try
            Dim tmpfile, fileToDl As String

            ' Fixed temporary path for the downloaded version descriptor. It is overwritten on
            ' each check and deleted after a successful one.
            tmpfile = System.IO.Path.GetTempPath() & "spdcd_upd"
            fileToDl = ""
            If Not IhmObject Is Nothing Then
                StedySoft.SenseSDK.DrawingCE.SenseColors.Header = Color.Black
                IhmObject.Text = MdlFunctions.Translate("update_checking")
            End If
            ' The webVersion resource is both the download source here and the webVersion field
            ' below. A failed download turns the header red, but the code still continues to the
            ' deserialization step.
            Dim succeed As Boolean = MdlFunctions.DownloadFile(My.Resources.webVersion, tmpfile, Nothing)
            If Not succeed Then
                If Not IhmObject Is Nothing Then
                    StedySoft.SenseSDK.DrawingCE.SenseColors.Header = Color.Red
                    IhmObject.Text = MdlFunctions.Translate("downloading_failed")
                End If
            End If
            ' These values are replaced by the deserialized object, so only the descriptor's own
            ' fields are used afterwards.
            Dim softwareVersion As New SoftwareWebUpdate
            With softwareVersion
                .webFileUpdate = ""
                .website = My.Resources.website
                .webVersion = My.Resources.webVersion
                .softVersion = GetVersion().ToString
            End With

            ' The descriptor is XML for SoftwareWebUpdate. If the file cannot be opened or parsed,
            ' the exception goes to the Catch, which shows its message in IhmObject.
            Dim stream As IO.FileStream = New IO.FileStream(tmpfile, IO.FileMode.Open)
            Dim deserializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(SoftwareWebUpdate))
            softwareVersion = CType(deserializer.Deserialize(stream), SoftwareWebUpdate)
            stream.Close()
            stream = Nothing
            deserializer = Nothing
            UpdateTimer.Enabled = False
            If succeed Then
                Dim ver As New System.Version(softwareVersion.softVersion)
                If GetVersion().CompareTo(ver) < 0 Then
                    'end of software check
                    If Not IhmObject Is Nothing Then StedySoft.SenseSDK.DrawingCE.SenseColors.Header = Color.Black
                    If Not IhmObject Is Nothing Then IhmObject.Text = MdlFunctions.Translate("update_available") & ver.ToString
                    Dim result As DialogResult = StedySoft.SenseSDK.DrawingCE.SenseAPIs.SenseMessageBox.Show(MdlFunctions.Translate("update_available") & ver.ToString & MdlFunctions.Translate("update_wish"), "Mise à Jour", StedySoft.SenseSDK.SenseMessageBoxButtons.YesNo)
                    If result = Windows.Forms.DialogResult.Yes Then
                        'update to do:
                        Dim tmp0, tmpfile0 As String
                        tmp0 = System.IO.Path.GetTempPath()
                        ' The CAB is named after the remote version, for example ixrazo1.3.0.0.cab
                        ' in the temp folder, so downloads of different versions do not overwrite
                        ' each other.
                        tmpfile0 = tmp0 & "ixrazo" & ver.ToString & ".cab"
                        If Not IhmObject Is Nothing Then StedySoft.SenseSDK.DrawingCE.SenseColors.Header = Color.Black
                        If Not IhmObject Is Nothing Then IhmObject.Text = MdlFunctions.Translate("downloading")
                        succeed = MdlFunctions.DownloadFile(softwareVersion.webFileUpdate, tmpfile0, IhmObject)
                        If Not succeed Then
                            StedySoft.SenseSDK.DrawingCE.SenseAPIs.SenseMessageBox.Show(MdlFunctions.Translate("downloading_failed"), MdlFunctions.Translate("error"), StedySoft.SenseSDK.SenseMessageBoxButtons.OK)
                            ' This early exit skips writing LastCheckUpDate and skips the
                            ' Patientez call at the end.
                            Exit Sub
                        Else
                            ' Starting the .cab by path hands it to the shell's handler for that
                            ' file type. HasExited is tested at once, without waiting for the
                            ' installer.
                            Dim p As Process = Process.Start(tmpfile0, "")
                            If p.HasExited Then
                                If Not IhmObject Is Nothing Then StedySoft.SenseSDK.DrawingCE.SenseColors.Header = Color.Black
                                If Not IhmObject Is Nothing Then IhmObject.Text = "CAB exit install"
                            End If
                        End If
                    End If
                Else
                    If Not IhmObject Is Nothing Then StedySoft.SenseSDK.DrawingCE.SenseColors.Header = Color.Black
                    If Not IhmObject Is Nothing Then IhmObject.Text = MdlFunctions.Translate("update_not_available")
                End If
                ' The check date is recorded only after a successful descriptor download, whether
                ' or not an update was installed. This restarts the seven-day throttle in
                ' CheckForUpdate.
                MdlFunctions.GetSetCreateRegistryKeyValue("LastCheckUpDate", CStr(Date.Today), MdlFunctions.REGKEYS.HKCU, "SoftWare\IxraZo", True)
                IO.File.Delete(tmpfile)
            Else
                If Not IhmObject Is Nothing Then StedySoft.SenseSDK.DrawingCE.SenseColors.Header = Color.Red
                If Not IhmObject Is Nothing Then IhmObject.Text = MdlFunctions.Translate("downloading_failed")
            End If
        Catch ex As Exception
            If Not IhmObject Is Nothing Then IhmObject.Text = "err: " & ex.Message
        End Try
        ' Patientez(False) runs after both success and caught errors, but not after the Exit Sub
        ' returns above.
        MdlFunctions.Patientez(False)

    End Sub
End Module
