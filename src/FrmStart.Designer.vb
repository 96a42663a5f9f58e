<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmStart
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MnuItm_Menu As System.Windows.Forms.MenuItem
    Friend WithEvents MnuItm_ShoppingList As System.Windows.Forms.MenuItem
    Friend WithEvents MnuItm_Products As System.Windows.Forms.MenuItem
    Friend WithEvents MnuItm_Store As System.Windows.Forms.MenuItem
    Friend WithEvents MnuItm_Open As System.Windows.Forms.MenuItem
    Friend WithEvents MnuItm_Save As System.Windows.Forms.MenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents MnuProductsCatalog As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAdd As System.Windows.Forms.MenuItem
    Friend WithEvents MnuProducts_QuickSearch As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSwitchToShoppingList As System.Windows.Forms.MenuItem
    Friend WithEvents MnuStore As System.Windows.Forms.MenuItem
    Friend WithEvents MnuStore_open As System.Windows.Forms.MenuItem
    Friend WithEvents MnuStore_Save As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShoppingList As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_SwitchToCatalog As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_Store As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_open As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_Save As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_HideBought As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_ShowPrice As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_ShowQte As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_fullScreen As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_Add As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_Delete As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_UncheckAll As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_ResetList As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem44 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuBack_Catalog As System.Windows.Forms.MenuItem
    Friend WithEvents PanelHeader As System.Windows.Forms.Panel
    Friend WithEvents MnuSearch As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_search As System.Windows.Forms.MenuItem
    Friend WithEvents MnuQuitSearch As System.Windows.Forms.MainMenu
    Friend WithEvents MnuQuitQuickSearch As System.Windows.Forms.MenuItem
    Friend WithEvents PanelSearchTxtBox As System.Windows.Forms.Panel
    Friend WithEvents senseTextToFind As StedySoft.SenseSDK.SenseTextboxControl
    Friend WithEvents senseListCtrl As StedySoft.SenseSDK.SenseListControl
    Friend WithEvents MainMenu_Online As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu_online_CheckMessage As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu_online_Update As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu_online_SendToUser As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu_online_Synchronise As System.Windows.Forms.MenuItem
    Friend WithEvents MainMenu_online_ViewListes As System.Windows.Forms.MenuItem
    Friend WithEvents MnuProductsCatalog_onLine As System.Windows.Forms.MenuItem
    Friend WithEvents MnuProductsCatalog_onLine_Synchronise As System.Windows.Forms.MenuItem
    Friend WithEvents MnuProductsCatalog_onLine_CheckMessages As System.Windows.Forms.MenuItem
    Friend WithEvents MnuProductsCatalog_onLineSendToUser As System.Windows.Forms.MenuItem
    Friend WithEvents MnuProductsCatalog_onLine_ViewLists As System.Windows.Forms.MenuItem
    Friend WithEvents MnuProductsCatalog_onLine_Update As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShoppingList_OnLine As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShoppingList_OnLine_Synchronise As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShoppingList_OnLine_CheckMessages As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShoppingList_OnLine_SendToUser As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShoppingList_OnLine_ViewLists As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShoppingList_OnLine_Update As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuItm_NewShop As System.Windows.Forms.MenuItem
    Friend WithEvents MnuStore_New As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_new As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDisplay As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents MnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents ContextMnuItem As System.Windows.Forms.ContextMenu
    Friend WithEvents ctxtMnuAdd As System.Windows.Forms.MenuItem
    Friend WithEvents ctxtMnuDel As System.Windows.Forms.MenuItem
    Friend WithEvents ctxtMnuMod As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAlphaSort As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSettings As System.Windows.Forms.MenuItem
    Friend WithEvents MnuStore_settings As System.Windows.Forms.MenuItem
    Friend WithEvents Mnushopping_settings As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuShopping_Edit As System.Windows.Forms.MenuItem
    Friend WithEvents PanelSort As System.Windows.Forms.Panel
    Friend WithEvents MnuCatSort As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSortManual As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuBack As System.Windows.Forms.MenuItem
    Friend WithEvents CtxtMnuFullScreen As System.Windows.Forms.MenuItem


    Private PreviousSelectedItem As StedySoft.SenseSDK.SenseListControl.ISenseListItem


    Private CurrentSelectedMoreItem As StedySoft.SenseSDK.SensePanelMoreItem

    Private CurrentRayon As Rayon


    Private ListContext As IxraZo.SenseTools.Spdcd_Type_Liste

End Class
