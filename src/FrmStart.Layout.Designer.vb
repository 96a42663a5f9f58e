Partial Public Class FrmStart
    Inherits System.Windows.Forms.Form

    'REMARQUE*********************************************
    'Ne pas modifier cette méthode à l'aide de l'éditeur de code de Windows Form.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmStart))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MnuItm_Menu = New System.Windows.Forms.MenuItem()
        Me.MnuItm_ShoppingList = New System.Windows.Forms.MenuItem()
        Me.MnuItm_Products = New System.Windows.Forms.MenuItem()
        Me.MnuSearch = New System.Windows.Forms.MenuItem()
        Me.MnuItm_Store = New System.Windows.Forms.MenuItem()
        Me.MnuItm_Open = New System.Windows.Forms.MenuItem()
        Me.MnuItm_Save = New System.Windows.Forms.MenuItem()
        Me.MnuItm_NewShop = New System.Windows.Forms.MenuItem()
        Me.MnuSettings = New System.Windows.Forms.MenuItem()
        Me.MenuItem22 = New System.Windows.Forms.MenuItem()
        Me.MainMenu_Online = New System.Windows.Forms.MenuItem()
        Me.MainMenu_online_Synchronise = New System.Windows.Forms.MenuItem()
        Me.MainMenu_online_CheckMessage = New System.Windows.Forms.MenuItem()
        Me.MainMenu_online_SendToUser = New System.Windows.Forms.MenuItem()
        Me.MainMenu_online_ViewListes = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MainMenu_online_Update = New System.Windows.Forms.MenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer()
        Me.MainMenuCatalog = New System.Windows.Forms.MainMenu()
        Me.MnuProductsCatalog = New System.Windows.Forms.MenuItem()
        Me.MnuSwitchToShoppingList = New System.Windows.Forms.MenuItem()
        Me.MnuProducts_QuickSearch = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MnuStore = New System.Windows.Forms.MenuItem()
        Me.MnuStore_open = New System.Windows.Forms.MenuItem()
        Me.MnuStore_Save = New System.Windows.Forms.MenuItem()
        Me.MnuStore_New = New System.Windows.Forms.MenuItem()
        Me.MnuStore_settings = New System.Windows.Forms.MenuItem()
        Me.MnuProductsCatalog_onLine = New System.Windows.Forms.MenuItem()
        Me.MnuProductsCatalog_onLine_Synchronise = New System.Windows.Forms.MenuItem()
        Me.MnuProductsCatalog_onLine_CheckMessages = New System.Windows.Forms.MenuItem()
        Me.MnuProductsCatalog_onLineSendToUser = New System.Windows.Forms.MenuItem()
        Me.MnuProductsCatalog_onLine_ViewLists = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MnuProductsCatalog_onLine_Update = New System.Windows.Forms.MenuItem()
        Me.MnuBack_Catalog = New System.Windows.Forms.MenuItem()
        Me.MnuAdd = New System.Windows.Forms.MenuItem()
        Me.MnuDelete = New System.Windows.Forms.MenuItem()
        Me.MnuEdit = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.MnuCatSort = New System.Windows.Forms.MenuItem()
        Me.MnuAlphaSort = New System.Windows.Forms.MenuItem()
        Me.MnuSortManual = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MnuBack = New System.Windows.Forms.MenuItem()
        Me.MainMenuShoppingList = New System.Windows.Forms.MainMenu()
        Me.MnuShoppingList = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_SwitchToCatalog = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_search = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_Store = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_open = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_Save = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_new = New System.Windows.Forms.MenuItem()
        Me.Mnushopping_settings = New System.Windows.Forms.MenuItem()
        Me.MnuShoppingList_OnLine = New System.Windows.Forms.MenuItem()
        Me.MnuShoppingList_OnLine_Synchronise = New System.Windows.Forms.MenuItem()
        Me.MnuShoppingList_OnLine_CheckMessages = New System.Windows.Forms.MenuItem()
        Me.MnuShoppingList_OnLine_SendToUser = New System.Windows.Forms.MenuItem()
        Me.MnuShoppingList_OnLine_ViewLists = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MnuShoppingList_OnLine_Update = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_ResetList = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_UncheckAll = New System.Windows.Forms.MenuItem()
        Me.MnuDisplay = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_HideBought = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_ShowPrice = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_ShowQte = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_fullScreen = New System.Windows.Forms.MenuItem()
        Me.MenuItem44 = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_Add = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_Edit = New System.Windows.Forms.MenuItem()
        Me.MnuShopping_Delete = New System.Windows.Forms.MenuItem()
        Me.PanelHeader = New System.Windows.Forms.Panel()
        Me.PanelSearchTxtBox = New System.Windows.Forms.Panel()
        Me.senseTextToFind = New StedySoft.SenseSDK.SenseTextboxControl()
        Me.senseHeaderCtrl = New StedySoft.SenseSDK.SenseHeaderControl()
        Me.MnuQuitSearch = New System.Windows.Forms.MainMenu()
        Me.MnuQuitQuickSearch = New System.Windows.Forms.MenuItem()
        Me.senseListCtrl = New StedySoft.SenseSDK.SenseListControl()
        Me.ContextMnuItem = New System.Windows.Forms.ContextMenu()
        Me.ctxtMnuAdd = New System.Windows.Forms.MenuItem()
        Me.ctxtMnuDel = New System.Windows.Forms.MenuItem()
        Me.ctxtMnuMod = New System.Windows.Forms.MenuItem()
        Me.CtxtMnuFullScreen = New System.Windows.Forms.MenuItem()
        Me.PanelSort = New System.Windows.Forms.Panel()
        Me.SenseButtonDown = New StedySoft.SenseSDK.SenseButtonControl()
        Me.senseButtonUp = New StedySoft.SenseSDK.SenseButtonControl()
        Me.PanelHeader.SuspendLayout()
        Me.PanelSearchTxtBox.SuspendLayout()
        Me.PanelSort.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MnuItm_Menu)
        '
        'MnuItm_Menu
        '
        resources.ApplyResources(Me.MnuItm_Menu, "MnuItm_Menu")
        Me.MnuItm_Menu.MenuItems.Add(Me.MnuItm_ShoppingList)
        Me.MnuItm_Menu.MenuItems.Add(Me.MnuItm_Products)
        Me.MnuItm_Menu.MenuItems.Add(Me.MnuSearch)
        Me.MnuItm_Menu.MenuItems.Add(Me.MnuItm_Store)
        Me.MnuItm_Menu.MenuItems.Add(Me.MenuItem22)
        Me.MnuItm_Menu.MenuItems.Add(Me.MainMenu_Online)
        '
        'MnuItm_ShoppingList
        '
        resources.ApplyResources(Me.MnuItm_ShoppingList, "MnuItm_ShoppingList")
        '
        'MnuItm_Products
        '
        resources.ApplyResources(Me.MnuItm_Products, "MnuItm_Products")
        '
        'MnuSearch
        '
        resources.ApplyResources(Me.MnuSearch, "MnuSearch")
        '
        'MnuItm_Store
        '
        resources.ApplyResources(Me.MnuItm_Store, "MnuItm_Store")
        Me.MnuItm_Store.MenuItems.Add(Me.MnuItm_Open)
        Me.MnuItm_Store.MenuItems.Add(Me.MnuItm_Save)
        Me.MnuItm_Store.MenuItems.Add(Me.MnuItm_NewShop)
        Me.MnuItm_Store.MenuItems.Add(Me.MnuSettings)
        '
        'MnuItm_Open
        '
        resources.ApplyResources(Me.MnuItm_Open, "MnuItm_Open")
        '
        'MnuItm_Save
        '
        resources.ApplyResources(Me.MnuItm_Save, "MnuItm_Save")
        '
        'MnuItm_NewShop
        '
        resources.ApplyResources(Me.MnuItm_NewShop, "MnuItm_NewShop")
        '
        'MnuSettings
        '
        resources.ApplyResources(Me.MnuSettings, "MnuSettings")
        '
        'MenuItem22
        '
        resources.ApplyResources(Me.MenuItem22, "MenuItem22")
        '
        'MainMenu_Online
        '
        resources.ApplyResources(Me.MainMenu_Online, "MainMenu_Online")
        Me.MainMenu_Online.MenuItems.Add(Me.MainMenu_online_Synchronise)
        Me.MainMenu_Online.MenuItems.Add(Me.MainMenu_online_CheckMessage)
        Me.MainMenu_Online.MenuItems.Add(Me.MainMenu_online_SendToUser)
        Me.MainMenu_Online.MenuItems.Add(Me.MainMenu_online_ViewListes)
        Me.MainMenu_Online.MenuItems.Add(Me.MenuItem1)
        Me.MainMenu_Online.MenuItems.Add(Me.MainMenu_online_Update)
        '
        'MainMenu_online_Synchronise
        '
        resources.ApplyResources(Me.MainMenu_online_Synchronise, "MainMenu_online_Synchronise")
        '
        'MainMenu_online_CheckMessage
        '
        resources.ApplyResources(Me.MainMenu_online_CheckMessage, "MainMenu_online_CheckMessage")
        '
        'MainMenu_online_SendToUser
        '
        resources.ApplyResources(Me.MainMenu_online_SendToUser, "MainMenu_online_SendToUser")
        '
        'MainMenu_online_ViewListes
        '
        resources.ApplyResources(Me.MainMenu_online_ViewListes, "MainMenu_online_ViewListes")
        '
        'MenuItem1
        '
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        '
        'MainMenu_online_Update
        '
        resources.ApplyResources(Me.MainMenu_online_Update, "MainMenu_online_Update")
        '
        'MainMenuCatalog
        '
        Me.MainMenuCatalog.MenuItems.Add(Me.MnuProductsCatalog)
        Me.MainMenuCatalog.MenuItems.Add(Me.MnuBack_Catalog)
        '
        'MnuProductsCatalog
        '
        resources.ApplyResources(Me.MnuProductsCatalog, "MnuProductsCatalog")
        Me.MnuProductsCatalog.MenuItems.Add(Me.MnuSwitchToShoppingList)
        Me.MnuProductsCatalog.MenuItems.Add(Me.MnuProducts_QuickSearch)
        Me.MnuProductsCatalog.MenuItems.Add(Me.MenuItem7)
        Me.MnuProductsCatalog.MenuItems.Add(Me.MnuStore)
        Me.MnuProductsCatalog.MenuItems.Add(Me.MnuProductsCatalog_onLine)
        '
        'MnuSwitchToShoppingList
        '
        resources.ApplyResources(Me.MnuSwitchToShoppingList, "MnuSwitchToShoppingList")
        '
        'MnuProducts_QuickSearch
        '
        resources.ApplyResources(Me.MnuProducts_QuickSearch, "MnuProducts_QuickSearch")
        '
        'MenuItem7
        '
        resources.ApplyResources(Me.MenuItem7, "MenuItem7")
        '
        'MnuStore
        '
        resources.ApplyResources(Me.MnuStore, "MnuStore")
        Me.MnuStore.MenuItems.Add(Me.MnuStore_open)
        Me.MnuStore.MenuItems.Add(Me.MnuStore_Save)
        Me.MnuStore.MenuItems.Add(Me.MnuStore_New)
        Me.MnuStore.MenuItems.Add(Me.MnuStore_settings)
        '
        'MnuStore_open
        '
        resources.ApplyResources(Me.MnuStore_open, "MnuStore_open")
        '
        'MnuStore_Save
        '
        resources.ApplyResources(Me.MnuStore_Save, "MnuStore_Save")
        '
        'MnuStore_New
        '
        resources.ApplyResources(Me.MnuStore_New, "MnuStore_New")
        '
        'MnuStore_settings
        '
        resources.ApplyResources(Me.MnuStore_settings, "MnuStore_settings")
        '
        'MnuProductsCatalog_onLine
        '
        resources.ApplyResources(Me.MnuProductsCatalog_onLine, "MnuProductsCatalog_onLine")
        Me.MnuProductsCatalog_onLine.MenuItems.Add(Me.MnuProductsCatalog_onLine_Synchronise)
        Me.MnuProductsCatalog_onLine.MenuItems.Add(Me.MnuProductsCatalog_onLine_CheckMessages)
        Me.MnuProductsCatalog_onLine.MenuItems.Add(Me.MnuProductsCatalog_onLineSendToUser)
        Me.MnuProductsCatalog_onLine.MenuItems.Add(Me.MnuProductsCatalog_onLine_ViewLists)
        Me.MnuProductsCatalog_onLine.MenuItems.Add(Me.MenuItem6)
        Me.MnuProductsCatalog_onLine.MenuItems.Add(Me.MnuProductsCatalog_onLine_Update)
        '
        'MnuProductsCatalog_onLine_Synchronise
        '
        resources.ApplyResources(Me.MnuProductsCatalog_onLine_Synchronise, "MnuProductsCatalog_onLine_Synchronise")
        '
        'MnuProductsCatalog_onLine_CheckMessages
        '
        resources.ApplyResources(Me.MnuProductsCatalog_onLine_CheckMessages, "MnuProductsCatalog_onLine_CheckMessages")
        '
        'MnuProductsCatalog_onLineSendToUser
        '
        resources.ApplyResources(Me.MnuProductsCatalog_onLineSendToUser, "MnuProductsCatalog_onLineSendToUser")
        '
        'MnuProductsCatalog_onLine_ViewLists
        '
        resources.ApplyResources(Me.MnuProductsCatalog_onLine_ViewLists, "MnuProductsCatalog_onLine_ViewLists")
        '
        'MenuItem6
        '
        resources.ApplyResources(Me.MenuItem6, "MenuItem6")
        '
        'MnuProductsCatalog_onLine_Update
        '
        resources.ApplyResources(Me.MnuProductsCatalog_onLine_Update, "MnuProductsCatalog_onLine_Update")
        '
        'MnuBack_Catalog
        '
        resources.ApplyResources(Me.MnuBack_Catalog, "MnuBack_Catalog")
        Me.MnuBack_Catalog.MenuItems.Add(Me.MnuAdd)
        Me.MnuBack_Catalog.MenuItems.Add(Me.MnuDelete)
        Me.MnuBack_Catalog.MenuItems.Add(Me.MnuEdit)
        Me.MnuBack_Catalog.MenuItems.Add(Me.MenuItem15)
        Me.MnuBack_Catalog.MenuItems.Add(Me.MnuCatSort)
        Me.MnuBack_Catalog.MenuItems.Add(Me.MenuItem3)
        Me.MnuBack_Catalog.MenuItems.Add(Me.MnuBack)
        '
        'MnuAdd
        '
        resources.ApplyResources(Me.MnuAdd, "MnuAdd")
        '
        'MnuDelete
        '
        resources.ApplyResources(Me.MnuDelete, "MnuDelete")
        '
        'MnuEdit
        '
        resources.ApplyResources(Me.MnuEdit, "MnuEdit")
        '
        'MenuItem15
        '
        resources.ApplyResources(Me.MenuItem15, "MenuItem15")
        '
        'MnuCatSort
        '
        resources.ApplyResources(Me.MnuCatSort, "MnuCatSort")
        Me.MnuCatSort.MenuItems.Add(Me.MnuAlphaSort)
        Me.MnuCatSort.MenuItems.Add(Me.MnuSortManual)
        '
        'MnuAlphaSort
        '
        resources.ApplyResources(Me.MnuAlphaSort, "MnuAlphaSort")
        '
        'MnuSortManual
        '
        resources.ApplyResources(Me.MnuSortManual, "MnuSortManual")
        '
        'MenuItem3
        '
        resources.ApplyResources(Me.MenuItem3, "MenuItem3")
        '
        'MnuBack
        '
        resources.ApplyResources(Me.MnuBack, "MnuBack")
        '
        'MainMenuShoppingList
        '
        Me.MainMenuShoppingList.MenuItems.Add(Me.MnuShoppingList)
        Me.MainMenuShoppingList.MenuItems.Add(Me.MenuItem8)
        '
        'MnuShoppingList
        '
        resources.ApplyResources(Me.MnuShoppingList, "MnuShoppingList")
        Me.MnuShoppingList.MenuItems.Add(Me.MnuShopping_SwitchToCatalog)
        Me.MnuShoppingList.MenuItems.Add(Me.MnuShopping_search)
        Me.MnuShoppingList.MenuItems.Add(Me.MenuItem4)
        Me.MnuShoppingList.MenuItems.Add(Me.MnuShopping_Store)
        Me.MnuShoppingList.MenuItems.Add(Me.MnuShoppingList_OnLine)
        '
        'MnuShopping_SwitchToCatalog
        '
        resources.ApplyResources(Me.MnuShopping_SwitchToCatalog, "MnuShopping_SwitchToCatalog")
        '
        'MnuShopping_search
        '
        resources.ApplyResources(Me.MnuShopping_search, "MnuShopping_search")
        '
        'MenuItem4
        '
        resources.ApplyResources(Me.MenuItem4, "MenuItem4")
        '
        'MnuShopping_Store
        '
        resources.ApplyResources(Me.MnuShopping_Store, "MnuShopping_Store")
        Me.MnuShopping_Store.MenuItems.Add(Me.MnuShopping_open)
        Me.MnuShopping_Store.MenuItems.Add(Me.MnuShopping_Save)
        Me.MnuShopping_Store.MenuItems.Add(Me.MnuShopping_new)
        Me.MnuShopping_Store.MenuItems.Add(Me.Mnushopping_settings)
        '
        'MnuShopping_open
        '
        resources.ApplyResources(Me.MnuShopping_open, "MnuShopping_open")
        '
        'MnuShopping_Save
        '
        resources.ApplyResources(Me.MnuShopping_Save, "MnuShopping_Save")
        '
        'MnuShopping_new
        '
        resources.ApplyResources(Me.MnuShopping_new, "MnuShopping_new")
        '
        'Mnushopping_settings
        '
        resources.ApplyResources(Me.Mnushopping_settings, "Mnushopping_settings")
        '
        'MnuShoppingList_OnLine
        '
        resources.ApplyResources(Me.MnuShoppingList_OnLine, "MnuShoppingList_OnLine")
        Me.MnuShoppingList_OnLine.MenuItems.Add(Me.MnuShoppingList_OnLine_Synchronise)
        Me.MnuShoppingList_OnLine.MenuItems.Add(Me.MnuShoppingList_OnLine_CheckMessages)
        Me.MnuShoppingList_OnLine.MenuItems.Add(Me.MnuShoppingList_OnLine_SendToUser)
        Me.MnuShoppingList_OnLine.MenuItems.Add(Me.MnuShoppingList_OnLine_ViewLists)
        Me.MnuShoppingList_OnLine.MenuItems.Add(Me.MenuItem5)
        Me.MnuShoppingList_OnLine.MenuItems.Add(Me.MnuShoppingList_OnLine_Update)
        '
        'MnuShoppingList_OnLine_Synchronise
        '
        resources.ApplyResources(Me.MnuShoppingList_OnLine_Synchronise, "MnuShoppingList_OnLine_Synchronise")
        '
        'MnuShoppingList_OnLine_CheckMessages
        '
        resources.ApplyResources(Me.MnuShoppingList_OnLine_CheckMessages, "MnuShoppingList_OnLine_CheckMessages")
        '
        'MnuShoppingList_OnLine_SendToUser
        '
        resources.ApplyResources(Me.MnuShoppingList_OnLine_SendToUser, "MnuShoppingList_OnLine_SendToUser")
        '
        'MnuShoppingList_OnLine_ViewLists
        '
        resources.ApplyResources(Me.MnuShoppingList_OnLine_ViewLists, "MnuShoppingList_OnLine_ViewLists")
        '
        'MenuItem5
        '
        resources.ApplyResources(Me.MenuItem5, "MenuItem5")
        '
        'MnuShoppingList_OnLine_Update
        '
        resources.ApplyResources(Me.MnuShoppingList_OnLine_Update, "MnuShoppingList_OnLine_Update")
        '
        'MenuItem8
        '
        resources.ApplyResources(Me.MenuItem8, "MenuItem8")
        Me.MenuItem8.MenuItems.Add(Me.MnuShopping_ResetList)
        Me.MenuItem8.MenuItems.Add(Me.MnuShopping_UncheckAll)
        Me.MenuItem8.MenuItems.Add(Me.MnuDisplay)
        Me.MenuItem8.MenuItems.Add(Me.MenuItem44)
        Me.MenuItem8.MenuItems.Add(Me.MnuShopping_Add)
        Me.MenuItem8.MenuItems.Add(Me.MnuShopping_Edit)
        Me.MenuItem8.MenuItems.Add(Me.MnuShopping_Delete)
        '
        'MnuShopping_ResetList
        '
        resources.ApplyResources(Me.MnuShopping_ResetList, "MnuShopping_ResetList")
        '
        'MnuShopping_UncheckAll
        '
        resources.ApplyResources(Me.MnuShopping_UncheckAll, "MnuShopping_UncheckAll")
        '
        'MnuDisplay
        '
        resources.ApplyResources(Me.MnuDisplay, "MnuDisplay")
        Me.MnuDisplay.MenuItems.Add(Me.MnuShopping_HideBought)
        Me.MnuDisplay.MenuItems.Add(Me.MnuShopping_ShowPrice)
        Me.MnuDisplay.MenuItems.Add(Me.MnuShopping_ShowQte)
        Me.MnuDisplay.MenuItems.Add(Me.MnuShopping_fullScreen)
        '
        'MnuShopping_HideBought
        '
        resources.ApplyResources(Me.MnuShopping_HideBought, "MnuShopping_HideBought")
        '
        'MnuShopping_ShowPrice
        '
        resources.ApplyResources(Me.MnuShopping_ShowPrice, "MnuShopping_ShowPrice")
        '
        'MnuShopping_ShowQte
        '
        resources.ApplyResources(Me.MnuShopping_ShowQte, "MnuShopping_ShowQte")
        '
        'MnuShopping_fullScreen
        '
        resources.ApplyResources(Me.MnuShopping_fullScreen, "MnuShopping_fullScreen")
        '
        'MenuItem44
        '
        resources.ApplyResources(Me.MenuItem44, "MenuItem44")
        '
        'MnuShopping_Add
        '
        resources.ApplyResources(Me.MnuShopping_Add, "MnuShopping_Add")
        '
        'MnuShopping_Edit
        '
        resources.ApplyResources(Me.MnuShopping_Edit, "MnuShopping_Edit")
        '
        'MnuShopping_Delete
        '
        resources.ApplyResources(Me.MnuShopping_Delete, "MnuShopping_Delete")
        '
        'PanelHeader
        '
        resources.ApplyResources(Me.PanelHeader, "PanelHeader")
        Me.PanelHeader.Controls.Add(Me.PanelSearchTxtBox)
        Me.PanelHeader.Controls.Add(Me.senseHeaderCtrl)
        Me.PanelHeader.Name = "PanelHeader"
        '
        'PanelSearchTxtBox
        '
        resources.ApplyResources(Me.PanelSearchTxtBox, "PanelSearchTxtBox")
        Me.PanelSearchTxtBox.Controls.Add(Me.senseTextToFind)
        Me.PanelSearchTxtBox.Name = "PanelSearchTxtBox"
        '
        'senseTextToFind
        '
        Me.senseTextToFind.AcceptsReturn = False
        Me.senseTextToFind.AcceptsTab = False
        resources.ApplyResources(Me.senseTextToFind, "senseTextToFind")
        Me.senseTextToFind.HideSelection = True
        Me.senseTextToFind.MaxLength = 32767
        Me.senseTextToFind.Multiline = False
        Me.senseTextToFind.Name = "senseTextToFind"
        Me.senseTextToFind.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.senseTextToFind.ReadOnly = False
        Me.senseTextToFind.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.senseTextToFind.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.senseTextToFind.WordWrap = False
        '
        'senseHeaderCtrl
        '
        resources.ApplyResources(Me.senseHeaderCtrl, "senseHeaderCtrl")
        Me.senseHeaderCtrl.Name = "senseHeaderCtrl"
        '
        'MnuQuitSearch
        '
        Me.MnuQuitSearch.MenuItems.Add(Me.MnuQuitQuickSearch)
        '
        'MnuQuitQuickSearch
        '
        resources.ApplyResources(Me.MnuQuitQuickSearch, "MnuQuitQuickSearch")
        '
        'senseListCtrl
        '
        resources.ApplyResources(Me.senseListCtrl, "senseListCtrl")
        Me.senseListCtrl.ContextMenu = Me.ContextMnuItem
        Me.senseListCtrl.FocusedItem = Nothing
        Me.senseListCtrl.IsSecondaryScrollType = False
        Me.senseListCtrl.MinimumMovement = 15
        Me.senseListCtrl.Name = "senseListCtrl"
        Me.senseListCtrl.ShowScrollIndicator = True
        Me.senseListCtrl.Springback = 0.35!
        Me.senseListCtrl.ThreadSleep = 100
        Me.senseListCtrl.TopIndex = 0
        Me.senseListCtrl.Velocity = 0.9!
        '
        'ContextMnuItem
        '
        Me.ContextMnuItem.MenuItems.Add(Me.ctxtMnuAdd)
        Me.ContextMnuItem.MenuItems.Add(Me.ctxtMnuDel)
        Me.ContextMnuItem.MenuItems.Add(Me.ctxtMnuMod)
        Me.ContextMnuItem.MenuItems.Add(Me.CtxtMnuFullScreen)
        '
        'ctxtMnuAdd
        '
        resources.ApplyResources(Me.ctxtMnuAdd, "ctxtMnuAdd")
        '
        'ctxtMnuDel
        '
        resources.ApplyResources(Me.ctxtMnuDel, "ctxtMnuDel")
        '
        'ctxtMnuMod
        '
        resources.ApplyResources(Me.ctxtMnuMod, "ctxtMnuMod")
        '
        'CtxtMnuFullScreen
        '
        resources.ApplyResources(Me.CtxtMnuFullScreen, "CtxtMnuFullScreen")
        '
        'PanelSort
        '
        resources.ApplyResources(Me.PanelSort, "PanelSort")
        Me.PanelSort.Controls.Add(Me.SenseButtonDown)
        Me.PanelSort.Controls.Add(Me.senseButtonUp)
        Me.PanelSort.Name = "PanelSort"
        '
        'SenseButtonDown
        '
        resources.ApplyResources(Me.SenseButtonDown, "SenseButtonDown")
        Me.SenseButtonDown.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SenseButtonDown.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SenseButtonDown.Name = "SenseButtonDown"
        '
        'senseButtonUp
        '
        resources.ApplyResources(Me.senseButtonUp, "senseButtonUp")
        Me.senseButtonUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.senseButtonUp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.senseButtonUp.Name = "senseButtonUp"
        '
        'FrmStart
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelSort)
        Me.Controls.Add(Me.senseListCtrl)
        Me.Controls.Add(Me.PanelHeader)
        Me.Menu = Me.mainMenu1
        Me.MinimizeBox = False
        Me.Name = "FrmStart"
        Me.PanelHeader.ResumeLayout(False)
        Me.PanelSearchTxtBox.ResumeLayout(False)
        Me.PanelSort.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    'Menu

End Class
