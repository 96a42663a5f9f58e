''' <summary>
''' Holds one shop's settings and its three lists (Rayons, Produits and Prodlst), and reads and
''' writes them as XML through XmlSerializer. A Produit points to a Rayon and a ProdList points to a
''' Produit, each by an integer key. Save clears those object references before writing. LinkObjects
''' rebuilds them from the keys after Save or Open, and for files stamped below version 1.6 it first
''' assigns keys and falls back to matching by name. The keyed and named lookups pass their search
''' value through private fields that each GetRInColl or GetPrInColl call sets before List.Find runs
''' the predicate. NeedToSave combines a shop-level flag with every item's flag, and setting it to
''' False clears them all.
''' </summary>
<Serializable()> _
Public Class NewShop
    ''' <summary>
    ''' Stored as a Boolean but exposed through the String property WebSync, whose setter parses
    ''' text and whose getter converts back to "True" or "False".
    ''' </summary>
    Private pWebSync As Boolean
#Region "Properties"
    Private pListOrigin As String

    Private plistVersionGen As String
    Private pName As String
    Private pImage As String
    Private pRayonsPath As String
    Private pProduitsPath As String
    Private pProdLstPath As String
    Public Const FICNAME_PRODUITS As String = "ClsProduit.xml"
    Public Const FICNAME_RAYONS As String = "ClsRayon.xml"
    Public Const FICNAME_PRODLST As String = "ClsProdLst.xml"
    ''' <summary>
    ''' BitmapDir reads and writes pBitmapDirPpc, not this field.
    ''' </summary>
    Private pBitmapDirPc As String
    Private pBitmapDirPpc As String
    Private pFilteredView As Boolean
    Private pStyleView As System.Windows.Forms.View
    Private pSaveListPath As String
    ''' <summary>
    ''' Both sizes are Shorts, so the registry text or the width-based default must fit in
    ''' -32768..32767 or CShort throws.
    ''' </summary>
    Private pSmallImgSz As Short
    Private pBigImgSz As Short
    Private pDevise As String

    ''' <summary>
    ''' All three lists are created empty in the constructor; the Rayons and Produits setters also
    ''' give key-0 items a fresh key.
    ''' </summary>
    Private lRayons As List(Of Rayon)
    Private lProduits As List(Of Produit)
    Private lProdLst As List(Of ProdList)
    'Array Pas AG comme in VB6
    Private pFont As String
    Private pFontSize As Single
    Private pShowColPrice As Boolean
    Private pShowColQuantity As Boolean
    Private pMaximize As Boolean
    Private pColPriceWidth As Integer
    Private pColQuantityWidth As Integer
    Private pColProductWidth As Integer
    'NE PAS PUBLIER
    Private pNeedToSave As Boolean

    Private pAddress_1 As String
    Private pAddress_2 As String
    Private pCity As String
    Private pZipCode As String
    Private pCountry As String
    Private pShareable As Boolean
    ''' <summary>
    ''' Stays Nothing until Open, Save or the FilePath setter assigns it; until then the FilePath
    ''' getter builds a default from SaveListPath and Name.
    ''' </summary>
    Private pFilePath As String
    Private pLastWebSync As Date

    ''' <summary>
    ''' Most defaults come from GetSetCreateRegistryKeyValue under HKCU\SoftWare\IxraZo, with a
    ''' fallback value passed in. Sizes derive from DefaultwindowSize: for a width of 480, big image
    ''' 72, small 48, product column 336, price and quantity columns 72. Int truncates but CInt
    ''' rounds to even, so a width of 250 gives a big image of 37 but a price column of 38.
    ''' </summary>
    Public Sub New()
        pName = "Default"
        pImage = ""
        pBitmapDirPpc = GetSetCreateRegistryKeyValue("ImageDir", GetApplicationDirectory() & "\IxraZo Pictures", REGKEYS.HKCU, "SoftWare\IxraZo", False)
        pSaveListPath = GetSetCreateRegistryKeyValue("SavePath", System.Environment.GetFolderPath(Environment.SpecialFolder.Personal), REGKEYS.HKCU, "SoftWare\IxraZo", False)
        ' CShort and CSng throw if the stored registry text is not numeric, so a bad value makes
        ' construction fail.
        pBigImgSz = CShort(GetSetCreateRegistryKeyValue("BigImageSize", CStr(Int(DefaultwindowSize().Width * 0.15)), REGKEYS.HKCU, "SoftWare\IxraZo", False))
        pSmallImgSz = CShort(GetSetCreateRegistryKeyValue("SmallImageSize", CStr(Int(DefaultwindowSize().Width * 0.1)), REGKEYS.HKCU, "SoftWare\IxraZo", False))
        pFont = GetSetCreateRegistryKeyValue("FontName", "Tahoma", REGKEYS.HKCU, "SoftWare\IxraZo", False)
        pFontSize = CSng(GetSetCreateRegistryKeyValue("FontSize", "10", REGKEYS.HKCU, "SoftWare\IxraZo", False))
        pStyleView = System.Windows.Forms.View.Details
        pListOrigin = "ppc"
        pColProductWidth = CInt(DefaultwindowSize().Width * 0.7)
        pColPriceWidth = CInt(DefaultwindowSize().Width * 0.15)
        pColQuantityWidth = CInt(DefaultwindowSize().Width * 0.15)
        pCountry = System.Globalization.RegionInfo.CurrentRegion.EnglishName
        pShareable = CBool(GetSetCreateRegistryKeyValue("Shareable", CStr(False), REGKEYS.HKCU, "SoftWare\IxraZo", False))
        ' Goes through the property setter, so the registry text "True", "1" or "-1" turns the
        ' flag on, case-insensitively.
        WebSync = GetSetCreateRegistryKeyValue("WebSync", CStr(False), REGKEYS.HKCU, "SoftWare\IxraZo", False)
        plistVersionGen = "1.0.0.0"
        pFilteredView = False
        pShowColPrice = True
        pShowColQuantity = True
        ' pDevise starts as the current culture's currency symbol, and pCountry as the current
        ' region's English name.
        pDevise = System.Globalization.NumberFormatInfo.CurrentInfo.CurrencySymbol.ToString
        lRayons = New List(Of Rayon)
        lProduits = New List(Of Produit)
        lProdLst = New List(Of ProdList)
        pMaximize = False
        pAddress_1 = ""
        pAddress_2 = ""
        pZipCode = CStr(0)
        pCity = ""
        ' A freshly built shop counts as unsaved until Save or Open clears the flag.
        pNeedToSave = True
    End Sub

    Public Function DefaultwindowSize() As Size
        Return MdlStart.DefaultwindowSize()
    End Function
#End Region


    ''' <summary>
    ''' Has two modes. In check mode it returns True at the first flagged ProdList. In clear mode it
    ''' walks every item, resets each flag and falls through to the Boolean default False. WichColl
    ''' defaults to this shop's Prodlst, and an empty list returns False.
    ''' </summary>
    Public Function SeekUpdated_ProdLst(Optional ByVal SwitchOffSaveFlag As Boolean = False, Optional ByVal WichColl As List(Of ProdList) = Nothing) As Boolean
        If WichColl Is Nothing Then WichColl = Prodlst
        For Each Pl As ProdList In WichColl
            If pl.NeedToSave Then
                If SwitchOffSaveFlag Then
                    pl.NeedToSave = False
                Else
                    Return True
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Same two modes as SeekUpdated_ProdLst, applied to Produits: check mode stops at the first
    ''' flagged item, clear mode resets all of them and returns False.
    ''' </summary>
    Public Function SeekUpdated_Produits(Optional ByVal SwitchOffSaveFlag As Boolean = False) As Boolean
        For Each Pr As Produit In Produits
            If pr.NeedToSave Then
                If SwitchOffSaveFlag Then
                    pr.NeedToSave = False
                Else
                    Return True
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Same two modes again, over Rayons; the NeedToSave setter calls all three in clear mode.
    ''' </summary>
    Public Function SeekUpdated_Rayons(Optional ByVal SwitchOffSaveFlag As Boolean = False) As Boolean
        For Each Ra As Rayon In Rayons
            If ra.NeedToSave Then
                If SwitchOffSaveFlag Then
                    ra.NeedToSave = False
                Else
                    Return True
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns the largest existing key plus one, so gaps are never reused: Rayon keys 3, 7 and 5
    ''' give 8, and an empty list gives 1. Only the type of o matters, and any object that is
    ''' neither a Rayon nor a Produit gets -1.
    ''' </summary>
    Public Shared Function GetFreeKey(ByVal o As Object, ByVal Shop As NewShop) As Integer
        Dim keytotest As Integer = 0
        If o.GetType Is GetType(Rayon) Then
            For Each r As Rayon In Shop.Rayons
                If r.KeyRayon > keytotest Then keytotest = r.KeyRayon
            Next
            Return keytotest + 1
        ElseIf o.GetType Is GetType(Produit) Then
            For Each p As Produit In Shop.Produits
                If p.KeyProduit > keytotest Then keytotest = p.KeyProduit
            Next
            Return keytotest + 1
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Sums GetCost over every ProdList; an empty list gives 0.
    ''' </summary>
    Public Function CalcTotalCost() As Single
        Dim result As Single = 0
        For Each pl As ProdList In Prodlst
            result += pl.GetCost
        Next
        Return result
    End Function

    ''' <summary>
    ''' Writes Shop, or xShop when ForExport is set, to IOfile. pFilePath and NeedToSave are updated
    ''' on Me, not on the shop written, and the registry and the save flag are left alone on export.
    ''' It returns True on success. On any exception it relinks the shop, shows a message and
    ''' returns False.
    ''' </summary>
    Public Function Save(ByVal IOfile As String, ByVal Shop As NewShop, Optional ByVal IhmControl As System.Windows.Forms.Control = Nothing, Optional ByVal ForExport As Boolean = False, Optional ByRef xShop As NewShop = Nothing) As Boolean
        Try
            ' In a single-line If, every colon-separated statement is conditional, so the header
            ' colour and the text change only when a control is given.
            If Not IhmControl Is Nothing Then StedySoft.SenseSDK.DrawingCE.SenseColors.Header = Drawing.Color.Black : IhmControl.Text = Translate("saving")
            Dim wshop As NewShop
            If ForExport Then
                wshop = xShop
            Else
                wshop = Shop
            End If
            ' Stamping the current version means a later Open takes the key-only branch of
            ' LinkObjects.
            wshop.ListVersionGen = GetVersion.ToString
            ' Object references are cleared before serializing, and LinkObjects restores them from
            ' the keys after writing, so that call must stay after Serialize. A failed save
            ' restores them too.
            For Each pl As ProdList In wshop.Prodlst
                pl.Produit = Nothing
            Next
            For Each pr As Produit In wshop.Produits
                pr.Rayon = Nothing
            Next
            ' FileMode.Create replaces any existing file, so a serializer failure can leave a
            ' partly written file behind.
            Using myfilestream As System.IO.FileStream = New System.IO.FileStream(IOfile, IO.FileMode.Create)
                Dim serializer As Xml.Serialization.XmlSerializer = New Xml.Serialization.XmlSerializer(GetType(NewShop))
                serializer.Serialize(myfilestream, wshop)
            End Using
            ' Set even for an export, so Me's FilePath then points at the exported file.
            pFilePath = IOfile
            LinkObjects(wshop, , , )
            If Not ForExport Then
                GetSetCreateRegistryKeyValue("LastOpenedMag", IOfile, REGKEYS.HKCU, "SoftWare\IxraZo", True)
                Me.NeedToSave = False
            End If
            If Not IhmControl Is Nothing Then StedySoft.SenseSDK.DrawingCE.SenseColors.Header = Drawing.Color.Black : IhmControl.Text = ""
            Return True
        Catch ex As Exception
            If Not IhmControl Is Nothing Then StedySoft.SenseSDK.DrawingCE.SenseColors.Header = Drawing.Color.Red : IhmControl.Text = "Error Save()"
            ' Relinks whichever shop was being written, since its references were cleared before
            ' the exception.
            LinkObjects(If(ForExport, xShop, Shop), , , )
            MsgBox(Translate("save_failed"), 48)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deserializes IOfile into a new NewShop. A missing or empty result outside export yields a
    ''' fresh default shop. Outside export the result becomes MyShopNew, is relinked and its path
    ''' goes to the registry. For export the lists are handed back through the ByRef arguments. Any
    ''' exception returns Nothing.
    ''' </summary>
    Public Function Open(ByVal IOfile As String, Optional ByVal IhmControl As System.Windows.Forms.Control = Nothing, Optional ByVal ForExport As Boolean = False, Optional ByRef xRcol As List(Of Rayon) = Nothing, Optional ByRef xPrCol As List(Of Produit) = Nothing, Optional ByRef xPlCol As List(Of ProdList) = Nothing, Optional ByRef xShop As NewShop = Nothing) As NewShop
        Try
            If Not IhmControl Is Nothing Then
                StedySoft.SenseSDK.DrawingCE.SenseColors.Header = Drawing.Color.Black
                Dim nomext As String = ""
                If IO.File.Exists(IOfile) Then
                    Dim info As New System.IO.FileInfo(IOfile)
                    nomext = info.Name
                End If
                IhmControl.Text = Translate("store_open") & " " & nomext
            End If
            Dim result As NewShop = Nothing
            Dim itime As Long
            Dim ftime As Long
            ' When the file does not exist, result stays Nothing and the default-shop branch below
            ' handles it.
            If IO.File.Exists(IOfile) Then
                itime = Environment.TickCount
                Using myfilestream As System.IO.FileStream = New System.IO.FileStream(IOfile, IO.FileMode.Open)

                    Dim serializer As Xml.Serialization.XmlSerializer = New Xml.Serialization.XmlSerializer(GetType(NewShop))
                    result = CType(serializer.Deserialize(myfilestream), NewShop)
                End Using
                ftime = Environment.TickCount
            End If

            ' With ForExport set and no file, result stays Nothing, so the first member access in
            ' the Else branch throws and the catch returns Nothing.
            If result Is Nothing And Not ForExport Then
                result = New NewShop
                result.Name = "default"
                InitDefaultObjects()


                MyShopNew = result

            Else
                If Not ForExport Then
                    MyShopNew = result
                End If

                If Not ForExport Then
                    ' SaveListPath becomes the file's folder, so later default paths and saves
                    ' land beside the opened file.
                    result.SaveListPath = System.IO.Path.GetDirectoryName(IOfile)
                    result.FilePath = IOfile
                    ' The catch also calls Patientez(False), so an exception inside LinkObjects
                    ' does not leave it at True.
                    Patientez(True)
                    LinkObjects(result, , , )
                    Patientez(False)
                Else
                    result.SaveListPath = System.IO.Path.GetDirectoryName(IOfile)
                    xRcol = result.Rayons
                    xPrCol = result.Produits
                    xPlCol = result.Prodlst
                    xShop = result
                    ' ForExport makes the upgrade path resolve ProdList entries against xPrCol
                    ' instead of the shop's own Produits.
                    LinkObjects(xShop, True, xPlCol, xPrCol)
                End If
            End If
            If Not IhmControl Is Nothing Then IhmControl.Text = ""
            ' Set on Me, not on result, and even when the default shop was created.
            pFilePath = IOfile
            If Not ForExport Then
                GetSetCreateRegistryKeyValue("LastOpenedMag", IOfile, REGKEYS.HKCU, "SoftWare\IxraZo", True)
            End If

            'NE PAS PUBLIER dans XML
            result.NeedToSave = False 'sainement

            Return result
        Catch ex As Exception
            Patientez(False)
            If Not IhmControl Is Nothing Then StedySoft.SenseSDK.DrawingCE.SenseColors.Header = Drawing.Color.Red : IhmControl.Text = ""
            Return Nothing
        End Try
    End Function
    Public Sub LinkObjects(ByVal Shop As NewShop, Optional ByVal ForExport As Boolean = False, Optional ByRef XLstCrs As List(Of ProdList) = Nothing, Optional ByRef Xproduits As List(Of Produit) = Nothing)
        Dim version As System.Version
        If Shop.ListVersionGen <> "" Then version = New System.Version(Shop.ListVersionGen) Else version = New System.Version("0.0.0.0")
        If version.CompareTo(New System.Version(1, 6, 0, 0)) < 0 Then
            'transformation 
            Dim Pr As Produit
            Dim Ra As Rayon
            Dim pos As Int16
            'crée un Key.
            For Each r As Rayon In Shop.Rayons
                If r.KeyRayon = 0 Then r.KeyRayon = GetFreeKey(r, Shop)
            Next
            For Each p2 As Produit In Shop.Produits
                ' Tries the key first, then the name held by the deserialized Rayon object; if
                ' both miss, Ra is Nothing and reading its KeyRayon throws.
                Ra = GetRInColl(p2.KeyRayon, Shop, pos, , Nothing)
                If Ra Is Nothing Then Ra = GetRInColl(p2.Rayon.Nom, Shop, pos, , Nothing)
                p2.Rayon = Ra
                p2.KeyRayon = p2.Rayon.KeyRayon
                If p2.KeyProduit = 0 Then p2.KeyProduit = GetFreeKey(p2, Shop)
            Next
            If Not ForExport Then
                For Each pl2 As ProdList In Shop.Prodlst
                    Pr = GetPrInColl(pl2.KeyProduit, Shop, pos, , Nothing)
                    If Pr Is Nothing Then Pr = GetPrInColl(pl2.Produit.Nom, Shop, pos, , Nothing)
                    pl2.Produit = Pr
                    pl2.KeyProduit = pl2.Produit.KeyProduit
                Next
            Else
                ' The export branch matches on key only, in Xproduits, with no name fallback.
                For Each pl2 As ProdList In XLstCrs
                    pl2.Produit = GetPrInColl(pl2.KeyProduit, Shop, pos, True, Xproduits)
                    pl2.KeyProduit = pl2.Produit.KeyProduit
                Next
            End If
        Else
            For Each pl As ProdList In Shop.Prodlst
                pl.Produit = GetPrInColl(pl.KeyProduit, Shop)
            Next
            For Each pr As Produit In Shop.Produits
                pr.Rayon = GetRInColl(pr.KeyRayon, Shop)
            Next
        End If

        'get problematic duplicated KeyProduit
        For Each pr As Produit In Shop.Produits
            ' FindPr reads this shared field, so it must be set before FindAll runs.
            FindPr_KeyProduit = pr.KeyProduit
            Dim prs As List(Of Produit) = Shop.Produits.FindAll(AddressOf FindPr)
            If prs.Count > 1 Then
                For compte As Int16 = 1 To prs.Count - 1
                    prs(compte).KeyProduit = GetFreeKey(prs(compte), Shop)
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' List.Find predicate; matches against FindRa_KeyRayon, which the keyed GetRInColl sets just
    ''' before calling Find.
    ''' </summary>
    Private Function FindRa(ByVal Ra As Rayon) As Boolean
        If Ra.KeyRayon = FindRa_KeyRayon Then Return True
        Return False
    End Function
    Private FindRa_KeyRayon As Int32
    Private Function FindRaByName(ByVal Ra As Rayon) As Boolean
        If Ra.Nom = FindRa_Nom Then Return True
        Return False
    End Function
    Private FindRa_Nom As String
    ''' <summary>
    ''' Searches Shop.Rayons, or ColR when ForExport is set, for the first Rayon with RaKey. pos
    ''' receives its index or -1; because pos is Int16, an index above 32767 throws
    ''' OverflowException.
    ''' </summary>
    Public Function GetRInColl(ByVal RaKey As Int32, ByVal Shop As NewShop, Optional ByRef pos As Int16 = -1, Optional ByVal ForExport As Boolean = False, Optional ByVal ColR As List(Of Rayon) = Nothing) As Rayon
        FindRa_KeyRayon = RaKey
        Dim cl As List(Of Rayon)
        If Not ForExport Then
            cl = Shop.Rayons
        Else
            cl = ColR
        End If
        Dim r As Rayon = cl.Find(AddressOf FindRa)
        If r Is Nothing Then pos = -1 Else pos = cl.IndexOf(r)
        Return r
    End Function
    ''' <summary>
    ''' Same as the keyed overload but matches Nom by exact, case-sensitive equality and returns the
    ''' first hit.
    ''' </summary>
    Public Function GetRInColl(ByVal R_name As String, ByVal Shop As NewShop, Optional ByRef pos As Int16 = -1, Optional ByVal ForExport As Boolean = False, Optional ByVal ColR As List(Of Rayon) = Nothing) As Rayon
        FindRa_Nom = R_name
        Dim cl As List(Of Rayon)
        If Not ForExport Then
            cl = Shop.Rayons
        Else
            cl = ColR
        End If
        Dim r As Rayon = cl.Find(AddressOf FindRaByName)
        If r Is Nothing Then pos = -1 Else pos = cl.IndexOf(r)
        Return r
    End Function
    ''' <summary>
    ''' Keyed Produit lookup in Shop.Produits, or in Col on export; it sets pos the same way as
    ''' GetRInColl.
    ''' </summary>
    Public Function GetPrInColl(ByVal Prkey As Int32, ByVal Shop As NewShop, Optional ByRef pos As Int16 = -1, Optional ByVal ForExport As Boolean = False, Optional ByVal Col As List(Of Produit) = Nothing) As Produit
        FindPr_KeyProduit = Prkey
        Dim cl As List(Of Produit)
        If Not ForExport Then
            cl = Shop.Produits
        Else
            cl = Col
        End If

        Dim r As Produit = cl.Find(AddressOf FindPr)
        If r Is Nothing Then pos = -1 Else pos = cl.IndexOf(r)
        Return r
    End Function
    ''' <summary>
    ''' Name lookup for Produit; when names repeat, the first match in list order wins.
    ''' </summary>
    Public Function GetPrInColl(ByVal PR_name As String, ByVal Shop As NewShop, Optional ByRef pos As Int16 = -1, Optional ByVal ForExport As Boolean = False, Optional ByVal Col As List(Of Produit) = Nothing) As Produit
        FindPr_Nom = PR_name
        Dim cl As List(Of Produit)
        If Not ForExport Then
            cl = Shop.Produits
        Else
            cl = Col
        End If
        Dim r As Produit = cl.Find(AddressOf FindPrByName)
        If r Is Nothing Then pos = -1 Else pos = cl.IndexOf(r)
        Return r
    End Function
    ''' <summary>
    ''' Public unlike the other predicates, since LinkObjects also calls it through FindAll; it
    ''' reads FindPr_KeyProduit.
    ''' </summary>
    Public Function FindPr(ByVal Pr As Produit) As Boolean
        If Pr.KeyProduit = FindPr_KeyProduit Then Return True
        Return False
    End Function
    Private Function FindPrByName(ByVal Pr As Produit) As Boolean
        If Pr.Nom = FindPr_Nom Then Return True
        Return False
    End Function
    Private FindPr_KeyProduit As Int32
    Private FindPr_Nom As String
    ''' <summary>
    ''' MemberwiseClone is shallow, so the copy shares the same Rayons, Produits and Prodlst lists
    ''' and their items with the original.
    ''' </summary>
    Public Function Clone() As NewShop
        Return Me.MemberwiseClone
    End Function

    ''' <summary>
    ''' Callers set these shared fields before passing FindPlGivenPr or FindPrGivenRa to a List
    ''' search; the state is global to all NewShop instances.
    ''' </summary>
    Public Shared PrToFind As Produit
    Public Shared RaToFind As Rayon

    ''' <summary>
    ''' Compares Pl.Produit with PrToFind through Equals, so a ProdList whose Produit is Nothing
    ''' throws here.
    ''' </summary>
    Public Shared Function FindPlGivenPr(ByVal Pl As ProdList) As Boolean
        If Pl.Produit.Equals(PrToFind) Then Return True
        Return False
    End Function
    Public Shared Function FindPrGivenRa(ByVal Pr As Produit) As Boolean
        If Pr.Rayon.Equals(RaToFind) Then Return True
        Return False
    End Function

#Region "Serialization"
    ''' <summary>
    ''' The setter is case-insensitive: "true", "1" and "-1" give True, while anything else,
    ''' including "yes" or an empty string, gives False. The getter converts the Boolean to the
    ''' string "True" or "False".
    ''' </summary>
    Public Property WebSync() As String
        Get
            Return pWebSync
        End Get
        Set(ByVal Value As String)
            Select Case LCase(Value)
                Case "true", "-1", "1"
                    pWebSync = True
                Case Else
                    pWebSync = False
            End Select
        End Set
    End Property
    ''' <summary>
    ''' The getter checks Prodlst, then Produits, then Rayons, and latches pNeedToSave to True on
    ''' the first flagged item. The flag stays True after item flags clear, until it is set to
    ''' False. Setting False clears every item flag through the SeekUpdated functions; setting True
    ''' touches only the shop flag.
    ''' </summary>
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property NeedToSave() As Boolean
        Get
            For Each Pl As ProdList In Prodlst
                If Pl.NeedToSave Then
                    pNeedToSave = True
                    Return pNeedToSave
                End If
            Next
            For Each Pr As Produit In Produits
                If Pr.NeedToSave Then
                    pNeedToSave = True
                    Return pNeedToSave
                End If
            Next
            For Each Ra As Rayon In Rayons
                If Ra.NeedToSave Then
                    pNeedToSave = True
                    Return pNeedToSave
                End If
            Next
            Return pNeedToSave
        End Get
        Set(ByVal Value As Boolean)
            pNeedToSave = Value
            If Not Value Then
                If Not Me Is Nothing Then
                    SeekUpdated_ProdLst(True)
                    SeekUpdated_Produits(True)
                    SeekUpdated_Rayons(True)
                End If
            End If
        End Set
    End Property

    Public Property ListOrigin() As String
        Get
            Return pListOrigin
        End Get
        Set(ByVal Value As String)
            pListOrigin = Value
        End Set
    End Property

    Public Property ListVersionGen() As String
        Get
            Return plistVersionGen
        End Get
        Set(ByVal Value As String)
            plistVersionGen = Value
        End Set
    End Property

    Public Property BigImageSize() As Short
        Get
            Return pBigImgSz
        End Get
        Set(ByVal Value As Short)
            pBigImgSz = Value
        End Set
    End Property
    Public Property SmallImageSize() As Short
        Get
            Return pSmallImgSz
        End Get
        Set(ByVal Value As Short)
            pSmallImgSz = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return pName
        End Get
        Set(ByVal Value As String)
            pName = Value
        End Set
    End Property
    Public Property Image() As String
        Get
            Return pImage
        End Get
        Set(ByVal Value As String)
            pImage = Value
        End Set
    End Property

    ''' <summary>
    ''' Alias for BitmapDirPpC; both are public read/write properties, so the same path is
    ''' serialized under both names.
    ''' </summary>
    Public Property BitmapDir() As String
        Get
            Return BitmapDirPpC
        End Get
        Set(ByVal Value As String)
            BitmapDirPpC = Value
        End Set
    End Property
   
    Public Property BitmapDirPC() As String
        Get
            Return pBitmapDirPc
        End Get
        Set(ByVal Value As String)
            pBitmapDirPc = Value
        End Set
    End Property
    Public Property BitmapDirPpC() As String
        Get
            Return pBitmapDirPpc
        End Get
        Set(ByVal Value As String)
            pBitmapDirPpc = Value
        End Set
    End Property

    Public Property FilteredView() As Boolean
        Get
            Return pFilteredView
        End Get
        Set(ByVal Value As Boolean)
            pFilteredView = Value
        End Set
    End Property

    Public Property SaveListPath() As String
        Get
            Return pSaveListPath
        End Get
        Set(ByVal Value As String)
            pSaveListPath = Value
        End Set
    End Property

    Public Property StyleView() As System.Windows.Forms.View
        Get
            Return pStyleView
        End Get
        Set(ByVal Value As System.Windows.Forms.View)
            pStyleView = Value
        End Set
    End Property
    Public Property Devise() As String
        Get
            Return pDevise
        End Get
        Set(ByVal Value As String)
            pDevise = Value
        End Set
    End Property
    ''' <summary>
    ''' After assignment, each item with key 0 gets a key from GetFreeKey over the new list: keys 0,
    ''' 2, 0 become 3, 2, 4.
    ''' </summary>
    Public Property Rayons() As List(Of Rayon)
        Get
            Return lRayons
        End Get
        Set(ByVal Value As List(Of Rayon))
            lRayons = Value
            For Each r As Rayon In lRayons
                If r.KeyRayon = 0 Then r.KeyRayon = GetFreeKey(r, Me)
            Next
        End Set
    End Property
    Public Property Produits() As List(Of Produit)
        Get
            Return lProduits
        End Get
        Set(ByVal Value As List(Of Produit))
            lProduits = Value
            For Each p As Produit In lProduits
                If p.KeyProduit = 0 Then p.KeyProduit = GetFreeKey(p, Me)
            Next
        End Set
    End Property
    ''' <summary>
    ''' Unlike Rayons and Produits, assigning this list assigns no keys.
    ''' </summary>
    Public Property Prodlst() As List(Of ProdList)
        Get
            Return lProdLst
        End Get
        Set(ByVal Value As List(Of ProdList))
            lProdLst = Value
        End Set
    End Property
    'Array Pas AG comme in VB6
    Public Property Font() As String
        Get
            Return pFont
        End Get
        Set(ByVal Value As String)
            pFont = Value
        End Set
    End Property
    ''' <summary>
    ''' A size of 0 is replaced by 10, the same value as the constructor's fallback.
    ''' </summary>
    Public Property FontSize() As Single
        Get
            Return pFontSize
        End Get
        Set(ByVal Value As Single)
            If Value = 0 Then Value = 10
            pFontSize = Value
        End Set
    End Property

    Public Property ShowColPrice() As Boolean
        Get
            Return pShowColPrice
        End Get
        Set(ByVal Value As Boolean)
            pShowColPrice = Value
        End Set
    End Property
    Public Property ShowColQuantity() As Boolean
        Get
            Return pShowColQuantity
        End Get
        Set(ByVal Value As Boolean)
            pShowColQuantity = Value
        End Set
    End Property
    Public Property Maximize() As Boolean
        Get
            Return pMaximize
        End Get
        Set(ByVal Value As Boolean)
            pMaximize = Value
        End Set
    End Property

    ''' <summary>
    ''' The constructor seeds the three column widths at 15%, 15% and 70% of the default window
    ''' width.
    ''' </summary>
    Public Property ColPriceWidth() As Int32
        Get
            Return pColPriceWidth
        End Get
        Set(ByVal Value As Int32)
            pColPriceWidth = Value
        End Set
    End Property
    Public Property ColQuantityWidth() As Int32
        Get
            Return pColQuantityWidth
        End Get
        Set(ByVal Value As Int32)
            pColQuantityWidth = Value
        End Set
    End Property
    Public Property ColProductWidth() As Int32
        Get
            Return pColProductWidth
        End Get
        Set(ByVal Value As Int32)
            pColProductWidth = Value
        End Set
    End Property
    Public Property Address_1() As String
        Get
            Return pAddress_1
        End Get
        Set(ByVal Value As String)
            pAddress_1 = Value
        End Set
    End Property
    Public Property Address_2() As String
        Get
            Return pAddress_2
        End Get
        Set(ByVal Value As String)
            pAddress_2 = Value
        End Set
    End Property
    Public Property ZipCode() As String
        Get
            Return pZipCode
        End Get
        Set(ByVal Value As String)
            pZipCode = Value
        End Set
    End Property
    Public Property Country() As String
        Get
            Return pCountry
        End Get
        Set(ByVal Value As String)
            pCountry = Value
        End Set
    End Property
    Public Property City() As String
        Get
            Return pCity
        End Get
        Set(ByVal Value As String)
            pCity = Value
        End Set
    End Property

    Public Property Shareable() As Boolean
        Get
            Return pShareable
        End Get
        Set(ByVal Value As Boolean)
            pShareable = Value
        End Set
    End Property


    'indepense de l'utilisateur
    <Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property FilePath() As String
        Get
            ' The default path is computed once and kept: with SaveListPath "C:\Lists" and Name
            ' "Default" it becomes "C:\Lists\Default.spdcd". Later changes to either field do not
            ' update it.
            If pFilePath Is Nothing Then
                pFilePath = pSaveListPath & "\" & pName & ".spdcd"
            End If
            Return pFilePath
        End Get
        Set(ByVal Value As String)
            pFilePath = Value
        End Set
    End Property

    Public Property LastWebSync() As Date
        Get
            Return pLastWebSync
        End Get
        Set(ByVal Value As Date)
            pLastWebSync = Value
        End Set
    End Property
#End Region

End Class
