' Shows application and shop settings as a grouped list, reads each setting's starting value, and
' writes the edits back when the form closes. ShowDialog(aShop) has to run first, because it
' stores the shop in LocalStore and the Load handler then builds three categories whose child
' items read from it. Each item's Tag keeps its key: keys with the "LocalStore." prefix map to a
' property of that shop object, and all other keys map to a registry value of the same name.
' Folder and numeric items open a picker or a number box when clicked, and SaveSettings walks
' every category while the form is closing to copy the edited values back.
Imports System.Drawing.Text
Imports System.ComponentModel
Imports StedySoft.SenseSDK

Public Class FrmSettings

    ''' <summary>
    ''' Chooses the click action that BuildItem attaches to a plain SensePanelItem. When the
    ''' optional argument is left out it is 0, which matches neither member, so the item gets no
    ''' click handler.
    ''' </summary>
    Private Enum EditType
        NumericBox = 2
        FolderBox = 4
    End Enum

    ''' <summary>
    ''' Folder picker shown over the form. It is declared WithEvents so its selection event reaches
    ''' the Handles clause below, and every folder click replaces it with a new instance.
    ''' </summary>
    Private WithEvents FileSelect As ctlFileSelect

    ''' <summary>
    ''' The shop being edited, set by ShowDialog before the form loads. BuildItem reads its
    ''' properties and SaveSettings writes changed values back into it.
    ''' </summary>
    Private LocalStore As NewShop

    ''' <summary>
    ''' Disposes the list control only after the Closing handler has saved the values and cleared
    ''' it.
    ''' </summary>
    Private Sub FrmSettings_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        senseListCtrl.Dispose()
    End Sub

    Private Sub FrmSettings_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Returns the list to its parent level first. SaveSettings reads the values from the
        ' items, so Clear has to come after it or there would be nothing left to save.
        Me.senseListCtrl.ShowParent()
        SaveSettings()
        Me.senseListCtrl.Clear()
    End Sub


    Private Sub FrmSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The back menu follows whether a category's children are on display, through these two
        ' handlers.
        AddHandler senseListCtrl.OnShowItemChildren, AddressOf OnShowItemChildren
        AddHandler senseListCtrl.OnHideItemChildren, AddressOf OnHideItemChildren

        Dim tmpMore As SensePanelMoreItem
        Dim tmpItms As New List(Of SenseListControl.ISenseListItem)

        ' Each category is a SensePanelMoreItem whose Name is both its translation key and the
        ' source of its label. The settings under it go into its Children, not into the top-level
        ' list.
        tmpMore = New SensePanelMoreItem("general")
        With tmpMore
            .PrimaryText = Translate(tmpMore.Name)
            .ProcessEntireButton = True
            .SecondaryText = ""
            .ShowSeparator = True
        End With
        Me.senseListCtrl.AddItem(tmpMore)

        ' These keys have no LocalStore. prefix, so their values come from the registry. The third
        ' argument picks the click action for a plain item.
        tmpItms.Add(BuildItem("SavePath", GetType(SensePanelItem), EditType.FolderBox))
        tmpItms.Add(BuildItem("ImageDir", GetType(SensePanelItem), EditType.FolderBox))
        tmpItms.Add(BuildItem("FontName", GetType(SensePanelComboItem)))
        tmpItms.Add(BuildItem("FontSize", GetType(SensePanelItem), EditType.NumericBox))
        tmpMore.Children.AddRange(tmpItms)

        tmpMore = New SensePanelMoreItem("Web")
        With tmpMore
            .PrimaryText = Translate(tmpMore.Name)
            .ProcessEntireButton = True
            .SecondaryText = ""
            .ShowSeparator = True
        End With
        Me.senseListCtrl.AddItem(tmpMore)
        ' tmpItms is reused for each category, and clearing it keeps the previous category's items
        ' from being added again.
        tmpItms.Clear()
        tmpItms.Add(BuildItem("WebUserName", GetType(SensePanelTextboxItem)))
        tmpItms.Add(BuildItem("WebPassword", GetType(SensePanelMaskedEditItem)))
        tmpItms.Add(BuildItem("Shareable", GetType(SensePanelCheckboxItem)))
        tmpItms.Add(BuildItem("WebSync", GetType(SensePanelCheckboxItem)))
        tmpItms.Add(BuildItem("CompressData", GetType(SensePanelCheckboxItem)))
        tmpItms.Add(BuildItem("MsgChecking", GetType(SensePanelCheckboxItem)))
        tmpItms.Add(BuildItem("AskForOnline", GetType(SensePanelCheckboxItem)))
        tmpMore.Children.AddRange(tmpItms)

        tmpMore = New SensePanelMoreItem("mystore")
        With tmpMore
            .PrimaryText = Translate(tmpMore.Name)
            .ProcessEntireButton = True
            .SecondaryText = ""
            .ShowSeparator = True
        End With
        Me.senseListCtrl.AddItem(tmpMore)
        tmpItms.Clear()

        ' These keys carry the LocalStore. prefix, so BuildItem and SaveSettings route them to
        ' properties of the shop object instead of the registry.
        tmpItms.Add(BuildItem("LocalStore.Name", GetType(SensePanelTextboxItem)))
        tmpItms.Add(BuildItem("LocalStore.Address_1", GetType(SensePanelTextboxItem)))
        tmpItms.Add(BuildItem("LocalStore.Address_2", GetType(SensePanelTextboxItem)))
        tmpItms.Add(BuildItem("LocalStore.City", GetType(SensePanelTextboxItem)))
        tmpItms.Add(BuildItem("LocalStore.ZipCode", GetType(SensePanelTextboxItem)))
        tmpItms.Add(BuildItem("LocalStore.Country", GetType(SensePanelTextboxItem)))
        tmpItms.Add(BuildItem("LocalStore.Devise", GetType(SensePanelTextboxItem)))
        tmpItms.Add(BuildItem("LocalStore.Shareable", GetType(SensePanelCheckboxItem)))
        tmpItms.Add(BuildItem("LocalStore.WebSync", GetType(SensePanelCheckboxItem)))
        tmpItms.Add(BuildItem("LocalStore.SaveListPath", GetType(SensePanelItem), EditType.FolderBox))
        tmpItms.Add(BuildItem("LocalStore.BitmapDir", GetType(SensePanelItem), EditType.FolderBox))
        tmpItms.Add(BuildItem("LocalStore.Font", GetType(SensePanelComboItem)))
        tmpItms.Add(BuildItem("LocalStore.FontSize", GetType(SensePanelItem), EditType.NumericBox))
        tmpMore.Children.AddRange(tmpItms)

    End Sub


    ''' <summary>
    ''' Builds one list item for a setting key: it looks up the current value, then creates the
    ''' control named by itmType and fills it in. The key is stored in both Name and Tag and is
    ''' translated for the label. A type not handled below returns Nothing.
    ''' </summary>
    Private Function BuildItem(ByRef InputData As String, _
                              ByVal itmType As Type, _
                              Optional ByVal actionTypeEdit As EditType = Nothing) As SenseListControl.ISenseListItem

        Dim strDescr As String = ""
        Dim strValue As String = ""

        strDescr = InputData


        ' find value for key in prefs
        If InputData.Contains("LocalStore.") Then
            ' Substring(11) drops the 11-character prefix, so "LocalStore.ZipCode" gives
            ' "ZipCode", the property to read.
            Dim PropertyName As String = InputData.Substring(11)

            Select Case PropertyName
                Case "Name"
                    strValue = LocalStore.Name
                Case "Address_1"
                    strValue = LocalStore.Address_1
                Case "Address_2"
                    strValue = LocalStore.Address_2
                Case "BitmapDir"
                    strValue = LocalStore.BitmapDir
                Case "City"
                    strValue = LocalStore.City
                Case "Country"
                    strValue = LocalStore.Country
                Case "Devise"
                    strValue = LocalStore.Devise
                Case "Font"
                    strValue = LocalStore.Font
                Case "FontSize"
                    strValue = CStr(LocalStore.FontSize)
                Case "SaveListPath"
                    strValue = LocalStore.SaveListPath
                Case "Shareable"
                    ' Non-string properties are turned into text. CStr of a Boolean gives "True"
                    ' or "False", which is what the checkbox branch compares against.
                    strValue = CStr(LocalStore.Shareable)
                Case "ZipCode"
                    strValue = LocalStore.ZipCode
                Case "WebSync"
                    strValue = LocalStore.WebSync
                Case Else
                    ' should never break
                    Stop
            End Select

        Else
            ' Registry values live under HKCU\SoftWare\IxraZo, named by the key itself. A
            ' missing value reads as "", so a checkbox starts unchecked and a numeric item starts
            ' empty.
            strValue = GetSetCreateRegistryKeyValue(InputData, "", REGKEYS.HKCU, "SoftWare\IxraZo", False)
        End If


        ' A plain item shows its value as secondary text. SaveSettings reads it back from
        ' SecondaryText, which the folder and number pickers overwrite.
        If itmType Is GetType(SensePanelItem) Then

            Dim itm As SensePanelItem = New SensePanelItem
            With itm
                .Name = InputData
                .PrimaryText = Translate(InputData)
                .Tag = strDescr
                .SecondaryText = strValue
            End With

            ' Check for special action items
            Select Case actionTypeEdit
                Case EditType.FolderBox
                    ' use folder chooser
                    AddHandler itm.OnClick, AddressOf itm_OnClick_folderChoose
                Case (EditType.NumericBox)
                    AddHandler itm.OnClick, AddressOf itm_OnClick_NumberChoose
            End Select


            Return itm
        ElseIf itmType Is GetType(SensePanelMaskedEditItem) Then

            Dim itm As SensePanelMaskedEditItem = New SensePanelMaskedEditItem
            With itm
                .Name = InputData
                .Text = Translate(InputData)
                ' The edit masks its input with asterisks. Value holds the stored setting, and
                ' SaveSettings reads it back from there.
                .MaskedEdit.PasswordChar = "*"c
                .MaskedEdit.Text = Translate(.Name)
                .Value = strValue
                .Tag = strDescr
            End With

            Return itm

        ElseIf itmType Is GetType(SensePanelCheckboxItem) Then
            Dim itm As SensePanelCheckboxItem = New SensePanelCheckboxItem

            With itm
                .Name = InputData
                .PrimaryText = Translate(InputData)
                .Tag = strDescr
                ' Only the exact text "True" checks the box, and any other stored text leaves it
                ' unchecked. SaveSettings writes a Boolean, which CStr turns back into "True" or
                ' "False".
                .Status = CInt(IIf(strValue = "True", ItemStatus.checked, ItemStatus.Unchecked))
            End With

            Return itm

        ElseIf itmType Is GetType(SensePanelTextboxItem) Then
            Dim itm As SensePanelTextboxItem = New SensePanelTextboxItem
            With itm
                .Name = InputData
                .LabelText = Translate(InputData)
                .Tag = strDescr
                .Text = strValue
            End With
            Return itm
        ElseIf itmType Is GetType(SensePanelComboItem) Then
            Dim itm As SensePanelComboItem = New SensePanelComboItem
            With itm
                .Name = InputData
                .LabelText = Translate(InputData)
                .Tag = strDescr

                ' Lists every installed font family, using its name as both the text and the
                ' value. The entry whose name matches the stored value becomes selected; if none
                ' matches, SelectedIndex is not set here.
                Using oInstalledFonts As New InstalledFontCollection

                    ' The index i is the position of the entry just added, so it can serve
                    ' directly as SelectedIndex.
                    For i As Int16 = 0 To oInstalledFonts.Families.Length - 1
                        itm.Items.Add(New SensePanelComboItem.Item(oInstalledFonts.Families(i).Name, oInstalledFonts.Families(i).Name))
                        ' set real value
                        If strValue = oInstalledFonts.Families(i).Name Then
                            itm.SelectedIndex = i
                        End If

                    Next
                End Using

            End With
            Return itm
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Covers the form with a folder picker opened at the item's current path. The chosen folder
    ''' arrives in FileSelect_FileorDirectory_Selected, which writes it to the focused item.
    ''' </summary>
    Private Sub itm_OnClick_folderChoose(Sender As Object)
        Dim itm As SensePanelItem = CType(Sender, SensePanelItem)
        Dim CurFolder As String = itm.SecondaryText

        ' Hide search
        Me.Menu = Nothing
        ' The main menu is removed while the picker is open, and the selection handler puts
        ' MainMenu1 back when the picker reports a result.
        FileSelect = New IxraZo.ctlFileSelect()

        With FileSelect
            .UseWindowsListView = False
            .Parent = Me
            .Dock = DockStyle.Fill
            .BringToFront()
            .FileOrDirectorySelect = IxraZo.ctlFileSelect.FileOrDirectory.DIRECTORY
            .DirectoryName = CurFolder
            .Show()
        End With

    End Sub

    ''' <summary>
    ''' Opens a number box seeded with the item's current value. On OK it puts curValue into the
    ''' item's secondary text and refreshes the list, so SaveSettings picks up that text.
    ''' </summary>
    Private Sub itm_OnClick_NumberChoose(Sender As Object)
        Dim itm As SensePanelItem = CType(Sender, SensePanelItem)
        ' Val reads an empty SecondaryText (no value stored yet) as 0.
        Dim curValue As Integer = CInt(Val(itm.SecondaryText))
        Dim aResult As Windows.Forms.DialogResult = DrawingCE.SenseAPIs.SenseNumericBox.Show(Translate("NewValue"), curValue)
        If aResult = Windows.Forms.DialogResult.OK Then
            itm.SecondaryText = CStr(curValue)
            Me.senseListCtrl.Update()
        End If
    End Sub


    ''' <summary>
    ''' Stores the shop in LocalStore before showing the form, because Load builds the items from
    ''' it. The result is OK however the form was closed.
    ''' </summary>
    Public Overloads Function ShowDialog(ByRef aShop As NewShop) As DialogResult
        LocalStore = aShop
        Me.ShowDialog()
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Return Windows.Forms.DialogResult.OK
    End Function

#Region " Handlers for Fileselect "

    ''' <summary>
    ''' NONE means the picker ended without a choice, and the picker is hidden and closed in both
    ''' branches. A chosen path is written to the list's focused item, so that item has to still be
    ''' the folder item that opened the picker.
    ''' </summary>
    Private Sub FileSelect_FileorDirectory_Selected(ByVal FileOrDir As String, ByVal OutType As ctlFileSelect.FileOrDirectory) Handles FileSelect.FileorDirectory_Selected

        If OutType <> ctlFileSelect.FileOrDirectory.NONE Then
            ' Hide selector
            FileSelect.Hide()
            FileSelect.Close()

            ' Set Value
            Dim tmpItm As SensePanelItem = CType(senseListCtrl.FocusedItem, SensePanelItem)
            tmpItm.SecondaryText = FileOrDir

            senseListCtrl.Update()
        Else
            ' Hide selector
            FileSelect.Hide()
            FileSelect.Close()

        End If

        ' Unhide search

        Me.Menu = Me.MainMenu1


    End Sub
#End Region


    ''' <summary>
    ''' Enables the back menu, with its translated label, while a category's children are shown.
    ''' </summary>
    Private Sub OnShowItemChildren(ByVal Sender As SenseListControl.ISenseListItem)
        With MnuBack
            .Enabled = True
            .Text = Translate("Back")
        End With
    End Sub

    ''' <summary>
    ''' Disables the back menu and blanks its label when the list goes back to the categories.
    ''' </summary>
    Private Sub OnHideItemChildren(ByVal Sender As SenseListControl.ISenseListItem)
        With MnuBack
            .Enabled = False
            .Text = ""
        End With

    End Sub


    ''' <summary>
    ''' Goes up from a category's children to the category list.
    ''' </summary>
    Private Sub MnuBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuBack.Click
        senseListCtrl.ShowParent()
    End Sub

    ''' <summary>
    ''' Walks each category's children, takes each item's value according to its control type, and
    ''' sends it to a destination chosen by the key in Tag. A shop property is written, and
    ''' NeedToSave set, only when its value differs. Registry values are written for every
    ''' non-prefixed item on each save.
    ''' </summary>
    Private Sub SaveSettings()
        Dim needToSave As Boolean = False

        For itm As Integer = 0 To Me.senseListCtrl.Count - 1
            Dim itmList As SenseListControl.ISenseListItem = Me.senseListCtrl.Item(itm)
            If itmList.GetType Is GetType(SensePanelMoreItem) Then
                ' Find items
                Dim itmdata As Object
                For i As Int16 = 0 To itmList.Children.Count - 1
                    Dim itmSub As SenseListControl.ISenseListItem = itmList.Children(i)
                    If itmSub.GetType Is GetType(SensePanelTextboxItem) Then
                        Dim itmText As SensePanelTextboxItem = CType(itmSub, SensePanelTextboxItem)
                        itmdata = itmText.Text
                    End If
                    If itmSub.GetType Is GetType(SensePanelNumericItem) Then
                        Dim itmNum As SensePanelNumericItem = CType(itmSub, SensePanelNumericItem)
                        itmdata = itmNum.Value
                    End If
                    If itmSub.GetType Is GetType(SensePanelItem) Then
                        Dim itmNum As SensePanelItem = CType(itmSub, SensePanelItem)
                        itmdata = itmNum.SecondaryText
                    End If
                    If itmSub.GetType Is GetType(SensePanelCheckboxItem) Then
                        Dim itmchck As SensePanelCheckboxItem = CType(itmSub, SensePanelCheckboxItem)
                        ' Checkbox state is kept as a Boolean. Through CStr it is stored as "True"
                        ' or "False", the text BuildItem checks for.
                        itmdata = IIf(itmchck.Status = ItemStatus.checked, True, False)
                    End If
                    If itmSub.GetType Is GetType(SensePanelComboItem) Then
                        Dim itmchck As SensePanelComboItem = CType(itmSub, SensePanelComboItem)
                        ' SelectedValue is the font name, because each entry was added with the
                        ' name as both text and value.
                        itmdata = itmchck.SelectedValue
                    End If
                    If itmSub.GetType Is GetType(SensePanelMaskedEditItem) Then
                        Dim itmchck As SensePanelMaskedEditItem = CType(itmSub, SensePanelMaskedEditItem)
                        itmdata = itmchck.Value
                    End If

                    ' Uses the same prefix test as BuildItem, so "LocalStore.City" gives "City"
                    ' after Substring(11).
                    If itmSub.Tag.ToString.Contains("LocalStore.") Then
                        Dim PropertyName As String = itmSub.Tag.ToString.Substring(11)

                        Select Case PropertyName
                            Case "Name"
                                If LocalStore.Name <> itmdata Then
                                    LocalStore.Name = CStr(itmdata)
                                    LocalStore.NeedToSave = True
                                End If
                            Case "Address_1"
                                If LocalStore.Address_1 <> itmdata Then
                                    LocalStore.Address_1 = CStr(itmdata)
                                    LocalStore.NeedToSave = True
                                End If
                            Case "Address_2"
                                If LocalStore.Address_2 <> itmdata Then
                                    LocalStore.Address_2 = CStr(itmdata)
                                    LocalStore.NeedToSave = True
                                End If
                            Case "BitmapDir"
                                If LocalStore.BitmapDir <> itmdata Then
                                    LocalStore.BitmapDir = CStr(itmdata)
                                    LocalStore.NeedToSave = True
                                End If
                            Case "City"
                                If LocalStore.City <> itmdata Then
                                    LocalStore.City = CStr(itmdata)
                                    LocalStore.NeedToSave = True
                                End If
                            Case "Country"
                                If LocalStore.Country <> itmdata Then
                                    LocalStore.Country = CStr(itmdata)
                                    LocalStore.NeedToSave = True
                                End If
                            Case "Devise"
                                If LocalStore.Devise <> itmdata Then
                                    LocalStore.Devise = CStr(itmdata)
                                    LocalStore.NeedToSave = True
                                End If
                            Case "Font"
                                If LocalStore.Font <> itmdata Then
                                    LocalStore.Font = CStr(itmdata)
                                    LocalStore.NeedToSave = True
                                End If
                            Case "FontSize"
                                If LocalStore.FontSize <> itmdata Then
                                    ' FontSize comes from a plain item's SecondaryText, so text
                                    ' such as "12" is converted to the Single 12.
                                    LocalStore.FontSize = CSng(itmdata)
                                    LocalStore.NeedToSave = True
                                End If
                            Case "SaveListPath"
                                If LocalStore.SaveListPath <> itmdata Then
                                    LocalStore.SaveListPath = CStr(itmdata)
                                    LocalStore.NeedToSave = True
                                End If
                            Case "Shareable"
                                If LocalStore.Shareable <> itmdata Then
                                    LocalStore.Shareable = CBool(itmdata)
                                    LocalStore.NeedToSave = True
                                End If
                            Case "ZipCode"
                                If LocalStore.ZipCode <> itmdata Then
                                    LocalStore.ZipCode = CStr(itmdata)
                                    LocalStore.NeedToSave = True
                                End If
                            Case "WebSync"
                                If LocalStore.WebSync <> itmdata Then
                                    LocalStore.WebSync = CStr(itmdata)
                                    LocalStore.NeedToSave = True
                                End If
                        End Select

                    Else
                        ' Keys without the prefix go back into the registry under the name they
                        ' were read from, written with True where BuildItem reads with False.
                        GetSetCreateRegistryKeyValue(itmSub.Tag.ToString, _
                                                 CStr(itmdata), _
                                                 REGKEYS.HKCU, _
                                                  "SoftWare\IxraZo", True)
                    End If
                Next
            End If
        Next itm

    End Sub

End Class
