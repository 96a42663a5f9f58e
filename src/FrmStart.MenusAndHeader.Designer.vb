Partial Public Class FrmStart
    Inherits System.Windows.Forms.Form


    Private WithEvents MainMenuCatalog As System.Windows.Forms.MainMenu

    Private WithEvents MainMenuShoppingList As System.Windows.Forms.MainMenu
    Private WithEvents senseHeaderCtrl As StedySoft.SenseSDK.SenseHeaderControl
End Class
