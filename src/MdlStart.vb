Module MdlStart

    Public MyShopNew As New NewShop

    ''' <summary>
    ''' coredll is the Windows CE system library that exports keybd_event.
    ''' </summary>
    Public Declare Sub keybd_event Lib "coredll" _
        (ByVal bVk As Byte, ByVal bScan As Byte, _
        ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)

End Module
