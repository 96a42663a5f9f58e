Imports StedySoft.SenseSDK
Imports Microsoft.WindowsCE.Forms

Partial Public Class clsFind
    Public Event CtrlFerme(ByVal FoundProd As Produit)
    Public Event CtrlAddToList(ByVal FoundProd As Produit)
    Public Event CtrlDeleteFromList(ByVal FoundProd As Produit)
    Public Event SearchList_gotFocus(ByVal sender As Object)

    Public CloseAfterClickedItem As Boolean = False
    Public WithEvents TimerInput As New Timer With {.Enabled = False}
    Friend WithEvents InputPanel1 As New InputPanel

    Public WithEvents pLstFoundItm As SenseListControl
    Public WithEvents pTxtToFind As SenseTextboxControl

    Public Function LstFoundITm(Optional ByRef Set_Lst As SenseListControl = Nothing) As SenseListControl
        If Set_Lst IsNot Nothing Then pLstFoundItm = Set_Lst
        Return pLstFoundItm
    End Function
    Public Function TxtToFind(Optional ByRef Set_TxtBox As SenseTextboxControl = Nothing) As SenseTextboxControl
        If Set_TxtBox IsNot Nothing Then pTxtToFind = Set_TxtBox
        Return pTxtToFind
    End Function
    Public Sub Close()
        LstFoundITm.Clear()
        TimerInput.Enabled = False
        InputPanel1.Enabled = False
        RaiseEvent CtrlFerme(Nothing)
    End Sub

    Sub New()
        TimerInput.Enabled = False
        If LstFoundITm Is Nothing Then Exit Sub
        If MyShopNew.Font <> "" Then LstFoundITm.Font = New System.Drawing.Font(MyShopNew.Font, MyShopNew.FontSize, FontStyle.Regular)

    End Sub
    Private Sub Itm_OnStatusChanged(ByVal Sender As Object, ByVal Status As StedySoft.SenseSDK.ItemStatus)
        Dim TheItm As SensePanelCheckboxItem = CType(Sender, SensePanelCheckboxItem)
        Dim TheProd As Produit = Nothing

        If TheItm.Tag.GetType Is GetType(ProdList) Then
            Dim TheProdlst As ProdList = CType(TheItm.Tag, ProdList)
            TheProd = TheProdlst.Produit
        ElseIf TheItm.Tag.GetType Is GetType(Produit) Then
            TheProd = CType(TheItm.Tag, Produit)
        End If
        If Status = ItemStatus.On Then
            RaiseEvent CtrlAddToList(TheProd)
            NewShop.PrToFind = TheProd
            TheItm.Tag = MyShopNew.Prodlst.Find(AddressOf NewShop.FindPlGivenPr)

        Else
            RaiseEvent CtrlDeleteFromList(TheProd)
            TheItm.Tag = TheProd
        End If
        TheItm.SecondaryText = SenseTools.GetSecondaryText(TheItm.Tag, SenseTools.Spdcd_Type_Liste.SEARCH)
        LstFoundITm.Update()

    End Sub

    ''' <summary>
    ''' Lists the products whose name holds the typed text, the exact name first, and offers to
    ''' create the typed name when no product bears it.
    ''' </summary>
    Public Sub FindIt()
        Dim text As String = TxtToFind.Text.Trim
        Dim found As List(Of Produit) = MyShopNew.Produits.FindAll(Function(p) p.Nom.IndexOf(text, StringComparison.CurrentCultureIgnoreCase) >= 0)
        found = found.OrderBy(Function(p) If(String.Compare(p.Nom, text, True) = 0, 0, 1)).ToList
        LstFoundITm.BeginUpdate()
        LstFoundITm.Clear()
        For Each pr As Produit In found
            NewShop.PrToFind = pr
            Dim itm As SensePanelCheckboxItem = SenseTools.BuildSimpleItem(SenseTools.Spdcd_Type_Liste.SEARCH, pr, MyShopNew.Prodlst.Find(AddressOf NewShop.FindPlGivenPr), pr.Rayon)
            AddHandler itm.OnStatusChanged, AddressOf Itm_OnStatusChanged
            AddHandler itm.OnClick, AddressOf FrmStart.itm_OnClick
            LstFoundITm.AddItem(itm)
        Next
        If text <> "" AndAlso (found.Count = 0 OrElse String.Compare(found(0).Nom, text, True) <> 0) Then
            Dim create As SensePanelItem = SenseTools.BuildSimpleItem(SenseTools.Spdcd_Type_Liste.SEARCH, New Produit With {.Rayon = MyShopNew.Rayons(0)}, Nothing, Nothing, False, text)
            AddHandler create.OnClick, AddressOf FrmStart.itm_OnClick
            LstFoundITm.AddItem(create)
        End If
        LstFoundITm.EndUpdate()
        LstFoundITm.Update()
    End Sub

    Private Sub TimerInput_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerInput.Tick
        Static LastText As String = ""
        If LastText <> TxtToFind.Text Then
            LastText = TxtToFind.Text
        Else
            FindIt()
            With TimerInput
                .Enabled = False
            End With
        End If
    End Sub
End Class
