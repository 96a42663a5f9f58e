''' <summary>
''' Quick search: the clsFind that lists the matching products in FrmStart's list, and the
''' shopping-list changes its ticks ask for.
''' </summary>
Module MdlFind

    Private WithEvents myFind As clsFind

    ''' <summary>
    ''' Hands the search FrmStart's list and search box each time, so that a new FrmStart is
    ''' served too.
    ''' </summary>
    Private Function Finder() As clsFind
        If myFind Is Nothing Then myFind = New clsFind
        myFind.LstFoundITm(FrmStart.senseListCtrl)
        myFind.TxtToFind(FrmStart.senseTextToFind)
        Return myFind
    End Function

    ''' <summary>
    ''' The search box's pause timer, re-armed by FrmStart on each keystroke.
    ''' </summary>
    Public ReadOnly Property TimerInput() As Timer
        Get
            Return Finder().TimerInput
        End Get
    End Property

    Public Sub find_FindIt(ByVal RunNow As Boolean)
        If RunNow Then Finder().TimerInput.Enabled = False
        Finder().FindIt()
    End Sub

    Public Sub find_FindClose()
        Finder().Close()
    End Sub

    Public Sub myFind_AddedPr(ByVal FoundProd As Produit) Handles myFind.CtrlAddToList
        MyShopNew.Prodlst.Add(New ProdList With {.Produit = FoundProd, .isBought = False, .Qte = CStr(FoundProd.QuantiteBase), .NeedToSave = True})
        MyShopNew.Prodlst.Sort(AddressOf MdlStart.TriDesCourses)
    End Sub

    Public Sub myFind_DeletedPr(ByVal FoundProd As Produit) Handles myFind.CtrlDeleteFromList
        NewShop.PrToFind = FoundProd
        MyShopNew.Prodlst.Remove(MyShopNew.Prodlst.Find(AddressOf NewShop.FindPlGivenPr))
        MyShopNew.NeedToSave = True
    End Sub

End Module
