' Shared helpers that build, refresh and reorder the rows of a SenseListControl whose items carry
' a Produit, ProdList or Rayon in their Tag. BuildSimpleItem creates a row and UpdateSenseListItem
' refreshes one, and both take the second text line from GetSecondaryText. Reordering never moves
' item objects: the ItemMove overloads swap the shown fields and Tags between existing items. They
' then write each tagged object's new position into Ordre and set NeedToSave. The multi-step
' ItemMove walks adjacent pairs through the pairwise overload, while GetItemAtPoint hit-tests in
' screen coordinates through ItemLocation.
Imports System.Drawing
Imports StedySoft.SenseSDK.SenseListControl
Imports StedySoft.SenseSDK

''' <summary>
''' Has only Shared members and no fields; the state it reads lives in NewShop and MyShopNew.
''' </summary>
Friend Class SenseTools

    ''' <summary>
    ''' Direction for the ItemMove overloads: HAUT steps toward index 0 and BAS toward the last
    ''' index.
    ''' </summary>
    Public Enum Sens
        HAUT = 1
        BAS = 2
    End Enum


    ''' <summary>
    ''' Refreshes an existing row from its Tag. Checkbox rows get name, secondary text, thumbnail
    ''' and Status; more-item rows get name and thumbnail only. The type checks are exact, so any
    ''' other item type is left untouched. The focused item's thumbnail is not reloaded, while
    ''' NoBitmap clears the image for every row.
    ''' </summary>
    Public Shared Sub UpdateSenseListItem(ByVal IItm As ISenseListItem, ByVal SenseList As SenseListControl, Optional ByVal NoBitmap As Boolean = False)

        If IItm.GetType Is GetType(SensePanelCheckboxItem) Then
            Dim Itm As SensePanelCheckboxItem = CType(IItm, SensePanelCheckboxItem)
            Dim oP As Produit = Nothing
            Dim oPl As ProdList = Nothing
            ' The Tag must be a Produit or a ProdList, since oP is read unconditionally below; for
            ' a ProdList the name and image come from its Produit.
            If Itm.Tag.GetType Is GetType(Produit) Then
                oP = CType(Itm.Tag, Produit)
            End If
            If Itm.Tag.GetType Is GetType(ProdList) Then
                oPl = CType(Itm.Tag, ProdList)
                oP = oPl.Produit
            End If
            With Itm
                .PrimaryText = oP.Nom
                .SecondaryText = GetSecondaryText(Itm.Tag)
                If NoBitmap Then
                    .IThumbnail = Nothing
                Else
                    If Not Itm Is SenseList.FocusedItem Then
                        .IThumbnail = getIImageFromFile(GetImgSrcPath(oP))
                    End If
                End If
                ' A Produit tag is On only when a ProdList is found in MyShopNew.Prodlst through
                ' NewShop.FindPlGivenPr, with NewShop.PrToFind set to the Produit just before the
                ' Find call; a ProdList tag uses its own isBought flag.
                If oPl Is Nothing Then
                    NewShop.PrToFind = oP
                    oPl = MyShopNew.Prodlst.Find(AddressOf NewShop.FindPlGivenPr)
                    .Status = IIf(Not oPl Is Nothing, ItemStatus.On, ItemStatus.Off)
                Else
                    .Status = IIf(oPl.isBought, ItemStatus.On, ItemStatus.Off)
                End If

                SenseList.Update()
            End With
        ElseIf IItm.GetType Is GetType(SensePanelMoreItem) Then
            Dim Itm As SensePanelMoreItem = CType(IItm, SensePanelMoreItem)
            ' CType throws InvalidCastException if a more-item's Tag is not a Rayon.
            Dim oRa As Rayon = CType(Itm.Tag, Rayon)
            With Itm
                .PrimaryText = oRa.Nom
                If NoBitmap Then
                    .IThumbnail = Nothing
                Else
                    If Not Itm Is SenseList.FocusedItem Then
                        .IThumbnail = getIImageFromFile(GetImgSrcPath(oRa))
                    End If
                End If
            End With

            SenseList.Update()
        End If


    End Sub

    ''' <summary>
    ''' Creates a new row for list kind What. With an empty newPrName it returns a checkbox row
    ''' whose text, Tag and Status depend on What, and RAYON or Perfomced_Action leave all three
    ''' unset. Otherwise it returns a plain SensePanelItem, tagged with oPr, that offers to create a
    ''' product named newPrName.
    ''' </summary>
    Public Shared Function BuildSimpleItem(ByVal What As Spdcd_Type_Liste, ByVal oPr As Produit, ByVal oPl As ProdList, ByVal oRa As Rayon, Optional ByVal NoBitmap As Boolean = False, Optional ByVal newPrName As String = "") As ISenseListItem


        If newPrName = "" Then
            Dim Itm As New SensePanelCheckboxItem
            With Itm
                .ButtonAnimation = True
                .Name = oPr.Nom
                .PrimaryText = oPr.Nom
                .ProcessEntireButton = False
                .Visible = True
                .ShowSeparator = True
                If NoBitmap Then
                    .IThumbnail = Nothing
                Else
                    .IThumbnail = getIImageFromFile(GetImgSrcPath(oPr))
                End If
                ' SHOPPING_LIST describes the ProdList; CATALOG and SEARCH pass the Produit, and
                ' GetSecondaryText then looks up its ProdList itself.
                If What = Spdcd_Type_Liste.SHOPPING_LIST Then
                    .SecondaryText = GetSecondaryText(oPl, Spdcd_Type_Liste.SHOPPING_LIST)
                ElseIf What = Spdcd_Type_Liste.CATALOG Then
                    .SecondaryText = GetSecondaryText(oPr, Spdcd_Type_Liste.CATALOG)
                ElseIf What = Spdcd_Type_Liste.SEARCH Then
                    .SecondaryText = GetSecondaryText(oPr, What)
                End If

                ' In SHOPPING_LIST, oPl must not be Nothing, because its isBought drives Status.
                ' In CATALOG and SEARCH, Status is On exactly when the caller passed a ProdList.
                If What = Spdcd_Type_Liste.SHOPPING_LIST Then
                    .Status = IIf(oPl.isBought, ItemStatus.On, ItemStatus.Off)
                    .Tag = oPl
                ElseIf What = Spdcd_Type_Liste.CATALOG Or What = Spdcd_Type_Liste.SEARCH Then
                    .Status = IIf(Not oPl Is Nothing, ItemStatus.On, ItemStatus.Off)
                    If What = Spdcd_Type_Liste.CATALOG Then
                        .Tag = oPr
                    ElseIf What = Spdcd_Type_Liste.SEARCH Then

                        ' SEARCH tags the ProdList when there is one, so a later
                        ' UpdateSenseListItem reads isBought from it instead of searching again.
                        If oPl Is Nothing Then
                            .Tag = oPr
                        Else
                            .Tag = oPl
                        End If
                    End If
                End If
            End With
            Return Itm
        Else
            Dim itm As New SensePanelItem
            With itm
                ' Only an empty oPr.Nom gets the create label, and the caller's Produit is then
                ' renamed to newPrName before GetSecondaryText runs. Example: newPrName "Milk"
                ' gives the translated create word followed by " Milk". A non-empty Nom leaves
                ' PrimaryText unset.
                If oPr.Nom = "" Then .Name = Translate("create")
                If oPr.Nom = "" Then
                    .PrimaryText = Translate("create") & " " & newPrName
                    oPr.Nom = newPrName
                End If
                .ButtonAnimation = True
                .SecondaryText = GetSecondaryText(oPr, What)
                .ShowSeparator = True
                .Tag = oPr
                .Visible = True
            End With
            Return itm
        End If

    End Function


    ''' <summary>
    ''' List kinds passed to BuildSimpleItem and GetSecondaryText; only SHOPPING_LIST, CATALOG and
    ''' SEARCH change what those methods produce.
    ''' </summary>
    Enum Spdcd_Type_Liste
        SHOPPING_LIST = 1
        CATALOG = 2
        RAYON = 3
        SEARCH = 4
        Perfomced_Action = 5
    End Enum

    ''' <summary>
    ''' Builds the second text line by joining, in order, the rayon name (SEARCH only), the
    ''' recurrent label (when Recycle is set), a base price (CATALOG only), the quantity and the
    ''' cost. The default What of Nothing is 0, which matches no member, so neither the SEARCH nor
    ''' the CATALOG part appears.
    ''' </summary>
    Public Shared Function GetSecondaryText(ByVal spdcdObj As Object, Optional ByVal What As Spdcd_Type_Liste = Nothing) As String
        Dim oP As Produit
        Dim oPl As ProdList
        ' spdcdObj must be a ProdList or a Produit, since oP is read unconditionally afterwards.
        If spdcdObj.GetType Is GetType(ProdList) Then
            If Not spdcdObj Is Nothing Then
                oPl = CType(spdcdObj, ProdList)
                oP = oPl.Produit
            End If
        ElseIf spdcdObj.GetType Is GetType(Produit) Then
            If Not spdcdObj Is Nothing Then
                oP = CType(spdcdObj, Produit)
                NewShop.PrToFind = oP
                oPl = MyShopNew.Prodlst.Find(AddressOf NewShop.FindPlGivenPr)
            End If
        End If

        Dim rayonText As String = ""
        If What = Spdcd_Type_Liste.SEARCH Then
            rayonText = oP.Rayon.Nom & " "
        End If

        Dim recurrentText As String = ""
        If oP.Recycle Then
            recurrentText = Translate("recurrent") & " "
        End If

        Dim qteText2 As String = ""
        If What = Spdcd_Type_Liste.CATALOG Then
            ' Example: Prix 3, QuantiteBase 500 and Unite "g" give "(3 for 500g)" with the
            ' translated word for "for", and no space between quantity and unit.
            qteText2 = "(" & oP.Prix & " " & Translate("for") & " " & oP.QuantiteBase & oP.Unite & ")"
        End If

        Dim costText As String = ""
        Dim qteText As String = ""
        If Not oPl Is Nothing Then
            ' Once a ProdList exists the catalog price is dropped, even in CATALOG, and quantity
            ' and cost are shown instead.
            qteText2 = ""
            ' Cost appears only when the price column is on and GetCost is non-zero, and is
            ' followed directly by MyShopNew.Devise.
            If MyShopNew.ShowColPrice And Not oPl.GetCost = 0 Then
                costText = "(" & oPl.GetCost.ToString & MyShopNew.Devise & ")"
            End If

            If MyShopNew.ShowColQuantity Then
                qteText = Translate("Quantité_short") & ": " & oPl.Qte & " " & oPl.Produit.Unite & " "
            End If
        End If

        ' Each part carries its own trailing space where one is needed, so no separator is added
        ' here.
        Return String.Format("{0}{1}{2}{3}{4}", rayonText, recurrentText, qteText2, qteText, costText)
    End Function

    ''' <summary>
    ''' Swaps thumbnail, name, texts, status and Tag between two items of the same kind, leaving
    ''' both objects at their indexes. Each Tag's Ordre becomes the index it now sits at, and both
    ''' are marked NeedToSave. It returns the item that now shows the moving content, or Nothing for
    ''' a missing item or an unknown type.
    ''' </summary>
    Public Shared Function ItemMove(ByRef MovingItem As ISenseListItem, ByRef ReplacedItem As ISenseListItem, ByVal InsteadOf As Boolean) As ISenseListItem


        If MovingItem Is Nothing Then Return Nothing
        If ReplacedItem Is Nothing Then Return Nothing


        ' The same item needs no swap, and its Ordre is left as it is.
        If MovingItem Is ReplacedItem Then Return MovingItem
        ' Indexes are read before the swap and become the Ordre targets; an Index above 32767
        ' makes the Int16 conversion overflow.
        Dim newIndex As Int16 = CType(ReplacedItem.Index, Int16)
        Dim oldIndex As Int16 = CType(MovingItem.Index, Int16)

        If MovingItem.GetType Is GetType(SensePanelCheckboxItem) Then
            Dim Moving As SensePanelCheckboxItem = CType(MovingItem, SensePanelCheckboxItem)
            Dim Replaced As SensePanelCheckboxItem = CType(ReplacedItem, SensePanelCheckboxItem)
            ' tmpItm only holds the replaced item's fields during the three-way swap and is never
            ' added to the list.
            Dim tmpItm As New SensePanelCheckboxItem
            With tmpItm
                .IThumbnail = Replaced.IThumbnail
                .Name = Replaced.Name
                .PrimaryText = Replaced.PrimaryText
                .SecondaryText = Replaced.SecondaryText
                .Status = Replaced.Status
                .Tag = Replaced.Tag
            End With


            With Replaced
                .IThumbnail = Moving.IThumbnail
                .Name = Moving.Name
                .PrimaryText = Moving.PrimaryText
                .SecondaryText = Moving.SecondaryText
                .Status = Moving.Status
                .Tag = Moving.Tag
                ' Example: moving index 2 onto index 5 sets the moved Produit's Ordre to 5 and the
                ' displaced one's to 2.
                CType(.Tag, Produit).Ordre = newIndex
                CType(.Tag, Produit).NeedToSave = True
            End With

            With Moving
                .IThumbnail = tmpItm.IThumbnail
                .Name = tmpItm.Name
                .PrimaryText = tmpItm.PrimaryText
                .SecondaryText = tmpItm.SecondaryText
                .Status = tmpItm.Status
                .Tag = tmpItm.Tag
                CType(.Tag, Produit).Ordre = oldIndex
                CType(.Tag, Produit).NeedToSave = True
            End With
            Return Replaced
        ElseIf MovingItem.GetType Is GetType(SensePanelMoreItem) Then
            Dim Moving As SensePanelMoreItem = CType(MovingItem, SensePanelMoreItem)
            Dim Replaced As SensePanelMoreItem = CType(ReplacedItem, SensePanelMoreItem)
            ' The same three-way swap for Rayon rows; Status is not copied here.
            Dim tmpItm As New SensePanelMoreItem
            With tmpItm
                .IThumbnail = Replaced.IThumbnail
                .Name = Replaced.Name
                .PrimaryText = Replaced.PrimaryText
                .SecondaryText = Replaced.SecondaryText
                .Tag = Replaced.Tag
            End With


            With Replaced
                .IThumbnail = Moving.IThumbnail
                .Name = Moving.Name
                .PrimaryText = Moving.PrimaryText
                .SecondaryText = Moving.SecondaryText
                .Tag = Moving.Tag


                CType(.Tag, Rayon).Ordre = newIndex
                CType(.Tag, Rayon).NeedToSave = True
            End With

            With Moving
                .IThumbnail = tmpItm.IThumbnail
                .Name = tmpItm.Name
                .PrimaryText = tmpItm.PrimaryText
                .SecondaryText = tmpItm.SecondaryText
                .Tag = tmpItm.Tag
                CType(.Tag, Rayon).Ordre = oldIndex
                CType(.Tag, Rayon).NeedToSave = True
            End With

            Return Replaced

        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Moves Item1's content to Item2's index by repeated adjacent swaps, so every item in between
    ''' shifts one place toward Item1's old slot. Example: moving from 1 to 4 swaps (1,2), (2,3) and
    ''' (3,4), and the content that was at 2, 3 and 4 ends up at 1, 2 and 3. It returns the item at
    ''' newIndex.
    ''' </summary>
    Public Shared Function ItemMove(ByRef Item1 As ISenseListItem, ByRef Item2 As ISenseListItem, ByRef Lst As SenseListControl) As ISenseListItem

        Dim oldIndex As Int16 = Item1.Index
        Dim newIndex As Int16 = Item2.Index
        Dim Direction As Sens
        ' Equal indexes choose BAS; its loop then runs zero times and the same position is
        ' returned.
        If oldIndex > newIndex Then
            Direction = Sens.HAUT
        Else
            Direction = Sens.BAS
        End If

        If Item1.GetType Is GetType(SensePanelCheckboxItem) Then
            Dim c As Int16
            If Direction = Sens.BAS Then
                For c = oldIndex To newIndex - 1
                    ItemMove(Lst.Item(c), Lst.Item(c + 1), True)
                Next
                Return Lst(newIndex)
            ElseIf Direction = Sens.HAUT Then
                ' Moving toward index 0 walks c downward. Example: from 4 to 1 swaps (4,3), (3,2)
                ' and (2,1).
                For c = oldIndex To newIndex + 1 Step -1
                    ItemMove(Lst.Item(c), Lst.Item(c - 1), True)
                Next
                Return Lst(newIndex)
            End If

        ElseIf Item1.GetType Is GetType(SensePanelMoreItem) Then
            ' Rayon rows use the same walk; any other item type reaches the final Return Nothing.
            Dim c As Int16
            If Direction = Sens.BAS Then
                For c = oldIndex To newIndex - 1
                    ItemMove(Lst.Item(c), Lst.Item(c + 1), True)
                Next
                Return Lst(newIndex)
            ElseIf Direction = Sens.HAUT Then
                For c = oldIndex To newIndex + 1 Step -1
                    ItemMove(Lst.Item(c), Lst.Item(c - 1), True)
                Next
                Return Lst(newIndex)
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Swaps itm's content with its neighbor one step in Direction, so the content travels while
    ''' the row objects stay put. At the first row for HAUT, or the last row for BAS, it returns itm
    ''' unchanged. Afterwards it scrolls to and repaints the neighbor, which is returned because it
    ''' now shows the moved content.
    ''' </summary>
    Public Shared Function ItemMove(ByRef itm As ISenseListItem, ByRef Lst As SenseListControl, ByVal Direction As Sens) As ISenseListItem
        If itm Is Nothing Then Return Nothing
        If itm.GetType Is GetType(SensePanelCheckboxItem) Then
            Dim Itm1 As SensePanelCheckboxItem = CType(itm, SensePanelCheckboxItem)
            Dim Itm2 As SensePanelCheckboxItem = Nothing
            If Direction = Sens.BAS Then
                ' These bounds checks keep the neighbor lookup below inside 0 to Count - 1.
                If Itm1.Index = Lst.Count - 1 Then
                    Return itm
                End If
            ElseIf Direction = Sens.HAUT Then
                If Itm1.Index = 0 Then
                    Return itm
                End If
            End If
            If Direction = Sens.BAS Then
                Itm2 = CType(Lst.Item(Itm1.Index + 1), SensePanelCheckboxItem)
            ElseIf Direction = Sens.HAUT Then
                Itm2 = CType(Lst.Item(Itm1.Index - 1), SensePanelCheckboxItem)
            End If
            Dim tmpItm As New SensePanelCheckboxItem
            With tmpItm
                .IThumbnail = Itm2.IThumbnail
                .Name = Itm2.Name
                .PrimaryText = Itm2.PrimaryText
                .SecondaryText = Itm2.SecondaryText
                .Status = Itm2.Status
                .Tag = Itm2.Tag

            End With
            With Itm2
                .IThumbnail = Itm1.IThumbnail
                .Name = Itm1.Name
                .PrimaryText = Itm1.PrimaryText
                .SecondaryText = Itm1.SecondaryText
                .Status = Itm1.Status
                .Tag = Itm1.Tag
                ' Ordre is read from the row the content lands on. Example: moving index 3 BAS
                ' gives the moved Produit Ordre 4 and the neighbor's Produit Ordre 3.
                CType(.Tag, Produit).Ordre = CType(.Index, Int16)
                CType(.Tag, Produit).NeedToSave = True
            End With
            With Itm1
                .IThumbnail = tmpItm.IThumbnail
                .Name = tmpItm.Name
                .PrimaryText = tmpItm.PrimaryText
                .SecondaryText = tmpItm.SecondaryText
                .Status = tmpItm.Status
                .Tag = tmpItm.Tag
                CType(.Tag, Produit).Ordre = CType(.Index, Int16)
                CType(.Tag, Produit).NeedToSave = True
            End With


            ' Itm2 now holds the moved entry, in either direction.
            Lst.ScrollIntoView(Itm2)
            Lst.Update()
            Return Itm2


        ElseIf itm.GetType Is GetType(SensePanelMoreItem) Then
            Dim Itm1 As SensePanelMoreItem = CType(itm, SensePanelMoreItem)
            Dim Itm2 As SensePanelMoreItem = Nothing
            If Direction = Sens.BAS Then
                If Itm1.Index = Lst.Count - 1 Then
                    Return itm
                End If
            ElseIf Direction = Sens.HAUT Then
                If Itm1.Index = 0 Then
                    Return itm
                End If
            End If

            If Direction = Sens.BAS Then
                Itm2 = CType(Lst.Item(Itm1.Index + 1), SensePanelMoreItem)
            ElseIf Direction = Sens.HAUT Then
                Itm2 = CType(Lst.Item(Itm1.Index - 1), SensePanelMoreItem)
            End If
            Dim tmpItm As New SensePanelCheckboxItem
            With tmpItm
                .IThumbnail = Itm2.IThumbnail
                .Name = Itm2.Name
                .PrimaryText = Itm2.PrimaryText
                .SecondaryText = Itm2.SecondaryText
                .Tag = Itm2.Tag
                ' Children are swapped along with the other fields, so they stay with the Rayon
                ' content they belong to.
                .Children = Itm2.Children
            End With
            With Itm2
                .IThumbnail = Itm1.IThumbnail
                .Name = Itm1.Name
                .PrimaryText = Itm1.PrimaryText
                .SecondaryText = Itm1.SecondaryText
                .Tag = Itm1.Tag

                CType(.Tag, Rayon).Ordre = CType(.Index, Int16)
                CType(.Tag, Rayon).NeedToSave = True
                .Children = Itm1.Children

            End With
            With Itm1
                .IThumbnail = tmpItm.IThumbnail
                .Name = tmpItm.Name
                .PrimaryText = tmpItm.PrimaryText
                .SecondaryText = tmpItm.SecondaryText
                .Tag = tmpItm.Tag

                CType(.Tag, Rayon).Ordre = CType(.Index, Int16)
                CType(.Tag, Rayon).NeedToSave = True
                .Children = tmpItm.Children

            End With
            ' Itm2 now holds the moved entry, in either direction.
            Lst.ScrollIntoView(Itm2)
            Lst.Update()
            Return Itm2
        End If
    End Function

    ''' <summary>
    ''' A linear hit test that returns the first item whose rectangle contains pt, or Nothing. The
    ''' rectangle starts at ItemLocation and is sized by the item's Width and Height. pt must be in
    ''' the same screen coordinates, adjusted for the header, that ItemLocation produces.
    ''' </summary>
    Public Shared Function GetItemAtPoint(ByVal pt As Point, ByVal Lst As SenseListControl, ByVal pnlHeader As Panel) As ISenseListItem

        For c As Int16 = 0 To Lst.Count - 1
            Dim item As ISenseListItem = Lst.Item(c)
            Dim pLocation As Point = ItemLocation(item, Lst, pnlHeader)
            ' Both bounds are inclusive, so a point on the border shared by two adjacent items
            ' matches the earlier one.
            If pt.X >= pLocation.X And pt.X <= pLocation.X + item.Width And (pt.Y >= pLocation.Y And pt.Y <= pLocation.Y + item.Height) Then
                Return item
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Converts the top-left of the item's client rectangle from Lst coordinates to screen
    ''' coordinates, then subtracts pnlHeader's height when one is given. Example: an item at (0,
    ''' 120), a list origin at screen (10, 50) and a 30-pixel header give (10, 140).
    ''' </summary>
    Friend Shared Function ItemLocation(ByVal Item As ISenseListItem, ByVal Lst As SenseListControl, ByVal pnlHeader As Panel) As Point
        With Lst
            Dim pPos = .PointToScreen(New Point(Item.ClientRectangle.X, Item.ClientRectangle.Y))
            If Not pnlHeader Is Nothing Then
                pPos.Y -= pnlHeader.Height
            End If
            Return pPos
        End With
    End Function

End Class
