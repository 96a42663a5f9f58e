' Shows a modal editor for either a Produit or a Rayon and writes the edited values back into the
' same object. ShowDialog checks the object's exact type to set context, fills the controls and
' waits; the OK handler copies the controls into the object, while Cancel copies nothing. The
' picture can come from a file picker or a web image search, and UpdateImage always records the
' chosen path in PictureBoxImgItm.Tag, which OK stores as ImgSrc. Giving focus to a text box
' raises the soft input panel, and the form shrinks so it stays above the panel.
Imports System.ComponentModel
Imports System.IO
Imports StedySoft.SenseSDK
Imports Microsoft.WindowsCE.Forms

Public Class FrmSpdcdItem

    ''' <summary>
    ''' Ra holds the Rayon being edited in the RAYON context, and Pr holds the Produit in the
    ''' CATALOG context.
    ''' </summary>
    Private Ra As Rayon = Nothing
    Private Pr As Produit = Nothing
    ''' <summary>
    ''' Selects which branch runs in ShowDialog and in the OK handler.
    ''' </summary>
    Private context As SenseTools.Spdcd_Type_Liste
    Private WithEvents FileSelect As ctlFileSelect

    Private WithEvents Sip As New InputPanel

    ''' <summary>
    ''' The type test uses GetType Is, so only an exact Produit or Rayon matches. Any other object
    ''' leaves context as it was. The returned result is whatever OK or Cancel set before hiding the
    ''' form.
    ''' </summary>
    Public Overloads Function ShowDialog(ByRef spdcdObj As Object) As System.Windows.Forms.DialogResult
        'Si l'objet est un produit.
        If spdcdObj.GetType Is GetType(Produit) Then
            Pr = spdcdObj
            context = SenseTools.Spdcd_Type_Liste.CATALOG
        ElseIf spdcdObj.GetType Is GetType(Rayon) Then
            Ra = spdcdObj
            context = SenseTools.Spdcd_Type_Liste.RAYON
        End If
        ' i and iSel start at zero, so if Pr.Rayon is not in MyShopNew.Rayons the combo selects
        ' the first aisle.
        Dim i, iSel As Integer
        Dim pos As Short
        If context = SenseTools.Spdcd_Type_Liste.RAYON Then
            'Si c'est un rayon on cache le prix.
            Me.Text = Translate("aisle")
            pos = -1
            ' The first letter is capitalized only when the aisle is found in MyShopNew and its
            ' name has more than one character; for example "fruits" becomes "Fruits".
            If MyShopNew.GetRInColl(Ra.KeyRayon, MyShopNew, pos, False, Nothing) IsNot Nothing AndAlso Ra.Nom.Length > 1 Then
                Ra.Nom = Ra.Nom.Substring(0, 1).ToUpper & Ra.Nom.Substring(1)
            End If
            senseTextboxObject.Text = Ra.Nom
            If Ra.ImgSrc <> "" Then
                UpdateImage(GetImgSrcPath(Ra))
                senseRadioControl1.Status = ItemStatus.Checked
                senseRadioControl1.Update()
            Else
                UpdateImage("")
                senseRadioControl2.Status = ItemStatus.Checked
                senseRadioControl2.Update()
            End If
            ' An aisle has no price, quantity, unit, recurrence or aisle, so these fields and
            ' their labels are hidden.
            SenseTextboxPrix.Hide()
            SenseTextboxQte.Hide()
            SenseTextboxUnite.Hide()
            senseCheckboxRecurent.Hide()
            senseComboRayons.Hide()
            lblBaseQty.Hide()
            lblPrice.Hide()
            lblUnit.Hide()
        ElseIf context = SenseTools.Spdcd_Type_Liste.CATALOG Then
            ' si c'est un produit, on rempli toutes les cases.
            Me.Text = Translate("product")

            pos = -1
            ' This is the reverse of the aisle rule: a product's name is capitalized only when the
            ' product is not yet in MyShopNew.
            If MyShopNew.GetPrInColl(Pr.KeyProduit, MyShopNew, pos, False, Nothing) IsNot Nothing Then
                senseTextboxObject.Text = Pr.Nom
            Else
                If Pr.Nom.Length > 1 Then
                    Pr.Nom = Pr.Nom.Substring(0, 1).ToUpper & Pr.Nom.Substring(1)
                End If
                senseTextboxObject.Text = Pr.Nom
            End If
            SenseTextboxPrix.Text = Pr.Prix
            SenseTextboxQte.Text = Pr.QuantiteBase
            SenseTextboxUnite.Text = Pr.Unite
            senseCheckboxRecurent.Status = CInt(IIf(Pr.Recycle, ItemStatus.Checked, ItemStatus.Unchecked))

            If Pr.ImgSrc <> "" Then
                UpdateImage(GetImgSrcPath(Pr))
                senseRadioControl1.Status = ItemStatus.Checked
            Else
                UpdateImage("")
                senseRadioControl2.Status = ItemStatus.Checked
            End If

            Dim Item As SenseComboControl.Item
            ' Each combo entry keeps its Rayon in Tag so the OK handler can read it back. The
            ' aisle is matched by reference, not by name.
            For Each RaItem As Rayon In MyShopNew.Rayons
                Item = New SenseComboControl.Item
                Item.Text = RaItem.Nom
                Item.Tag = RaItem
                senseComboRayons.Items.Add(Item)
                If RaItem Is Pr.Rayon Then iSel = i
                i = i + 1
            Next
            senseComboRayons.SelectedIndex = iSel
            senseComboRayons.Update()
        End If
        Patientez(False)
        ' Blocks until OK or Cancel sets DialogResult and hides the form.
        Me.ShowDialog()
        Return Me.DialogResult
    End Function

    Private Sub FrmSpdcdItem_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Only closing the form disposes the combo; OK and Cancel just hide the form.
        senseComboRayons.Items.Clear()
        senseComboRayons.Dispose()
    End Sub

    Private Sub PictureBoxImgItm_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBoxImgItm.Click
        senseRadioControl1.Update()
        ' A new picker is built on each click, docked over the whole form, opened at BitmapDir and
        ' limited to four image extensions.
        FileSelect = New ctlFileSelect
        Patientez(True)
        With FileSelect
            .FileExt.Add(".jpg")
            .FileExt.Add(".png")
            .FileExt.Add(".gif")
            .FileExt.Add(".bmp")
            .Parent = Me
            .UseWindowsListView = True
            .Dock = DockStyle.Fill
            .BringToFront()
            .FileOrDirectorySelect = ctlFileSelect.FileOrDirectory.FILE
            .DirectoryName = MyShopNew.BitmapDir
            .Show()
        End With
        Patientez(False)
    End Sub

    Private Sub FileSelect_FileorDirectory_Selected(ByVal FileOrDir As String, ByVal OutType As ctlFileSelect.FileOrDirectory) Handles FileSelect.FileorDirectory_Selected
        ' Choosing a directory, or cancelling, only closes the picker and leaves the picture unchanged.
        If OutType = ctlFileSelect.FileOrDirectory.FILE Then
            FileSelect.Close()
            FileSelect.Hide()
            UpdateImage(FileOrDir)
            senseRadioControl1.Status = ItemStatus.Checked
        Else
            FileSelect.Close()
            FileSelect.Hide()
        End If
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' A missing file or an empty string clears the picture, its Tag and the file name label.
    ''' </summary>
    Private Sub UpdateImage(ByVal fn As String)
        If File.Exists(fn) Then
            ' The picture shown is a copy and the previous one is released, so no file stays
            ' locked.
            Using picture As New Bitmap(fn)
                If PictureBoxImgItm.Image IsNot Nothing Then PictureBoxImgItm.Image.Dispose()
                PictureBoxImgItm.Image = New Bitmap(picture)
            End Using
            Dim fi As New FileInfo(fn)

            ' The directory paths are compared as exact strings. A file inside BitmapDir is stored
            ' by name only (BitmapDir\apple.jpg gives "apple.jpg"); any other file keeps its full
            ' path.
            If fi.Directory.FullName = MyShopNew.BitmapDir Then
                PictureBoxImgItm.Tag = fi.Name
            Else
                PictureBoxImgItm.Tag = fn
            End If
            With LabelBmpFilename
                .Font = New Font("tahoma", 6, FontStyle.Regular)
                .Text = fi.Name
                .Update()
            End With
        Else
            PictureBoxImgItm.Image = Nothing
            PictureBoxImgItm.Tag = Nothing
            With LabelBmpFilename
                .Font = New Font("tahoma", 6, FontStyle.Regular)
                .Text = ""
                .Update()
            End With
        End If
        PictureBoxImgItm.Refresh()
    End Sub

    ''' <summary>
    ''' Checking the "no image" radio removes the picture; the Unchecked notification is ignored.
    ''' </summary>
    Private Sub senseRadioControl2_Click(ByVal sender As Object, ByVal status As StedySoft.SenseSDK.ItemStatus)
        If status = ItemStatus.Unchecked Then Exit Sub
        senseRadioControl2.Update()
        UpdateImage("")
    End Sub

    Private Sub senseButtonOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles senseButtonOk.Click

        Select Case context
            Case SenseTools.Spdcd_Type_Liste.CATALOG
                With Pr
                    .Nom = senseTextboxObject.Text
                    .ImgSrc = PictureBoxImgItm.Tag
                    .NeedToSave = True
                    ' If the price text cannot be parsed, the previous Prix is kept.
                    Try
                        .Prix = Single.Parse(SenseTextboxPrix.Text)
                    Catch ex As Exception
                    End Try
                    .QuantiteBase = SenseTextboxQte.Text
                    ' Reads the Rayon stored in the selected combo item's Tag and copies its key
                    ' into KeyRayon.
                    .Rayon = senseComboRayons.SelectedItem.Tag
                    .KeyRayon = .Rayon.KeyRayon
                    .Recycle = CBool(IIf(senseCheckboxRecurent.Status = ItemStatus.Checked, True, False))

                    .Unite = SenseTextboxUnite.Text
                    ' An Ordre of 0 becomes 1, and any other value is kept; for example 0 gives 1
                    ' and 5 stays 5.
                    .Ordre = CType(IIf(.Ordre = Nothing, 1, .Ordre), Int16)
                    ' IIf evaluates both arguments, so GetFreeKey runs every time, but its result
                    ' is used only when KeyProduit is 0.
                    .KeyProduit = CInt(IIf(.KeyProduit = Nothing, NewShop.GetFreeKey(Pr, MyShopNew), .KeyProduit))
                End With
            Case SenseTools.Spdcd_Type_Liste.RAYON
                With Ra
                    .ImgSrc = PictureBoxImgItm.Tag
                    .NeedToSave = True
                    .Nom = senseTextboxObject.Text
                    .Ordre = CType(IIf(.Ordre = Nothing, 1, .Ordre), Int16)
                    .KeyRayon = CInt(IIf(.KeyRayon = Nothing, NewShop.GetFreeKey(Ra, MyShopNew), .KeyRayon))
                End With
        End Select
        ' After this line, showing or hiding the input panel no longer resizes this form.
        RemoveHandler Sip.EnabledChanged, AddressOf Sip_EnabledChanged
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub SenseButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SenseButtonCancel.Click
        RemoveHandler Sip.EnabledChanged, AddressOf Sip_EnabledChanged
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler senseRadioControl1.OnStatusChanged, AddressOf senseRadioControl1_StatusChanged
        ' The radio controls report changes through OnStatusChanged with an ItemStatus: the first
        ' opens the file picker, the second clears the picture and the third starts the web
        ' search.
        AddHandler senseRadioControl2.OnStatusChanged, AddressOf senseRadioControl2_Click

        AddHandler SenseRadioControl3.OnStatusChanged, AddressOf CtlBtnWeb_Click

    End Sub

    Private Sub senseRadioControl1_StatusChanged(ByVal sender As Object, ByVal status As StedySoft.SenseSDK.ItemStatus)
        If status = ItemStatus.Unchecked Then Exit Sub
        ' Checking the image radio opens the same picker as tapping the picture.
        PictureBoxImgItm_Click(sender, System.EventArgs.Empty)
    End Sub

    Private Sub CtlBtnWeb_Click(ByVal sender As Object, ByVal Status As StedySoft.SenseSDK.ItemStatus)

        SenseRadioControl3.Update()
        If Status = ItemStatus.Unchecked Then Exit Sub

        'Well, a bit complicated but it works ok !
        '5 steps, 1) create a temp folder in my device (where save image from the web), 2) create an entry in the register, that tell where i 
        'have to save images DL from the net, else ask folder I, 3) open an intenet DL, 4) copy the new pic in my directory, rename it and
        'load image in my device, 5) erase this temp folder.

        Dim directoryBmp As New DirectoryInfo(MyShopNew.BitmapDir)
        ' Keeps the current save location so it can be written back after browsing.
        Dim savinglocation As String = GetSetCreateRegistryKeyValue("Default", "", REGKEYS.HKCR, "systemfileassociations\image\shell\save\save location", False)

        'step 1
        Dim Files As String()
        Dim path As String
        Dim fi As FileInfo
        Dim filename As String

        ' Temporary download folder under My Documents.
        path = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\temp_spdcd_bmp"

        ' The registry save location is redirected only when BitmapDir exists; otherwise the
        ' temporary folder is simply created.
        If directoryBmp.Exists Then
            ' maybe BMP dir has some pictures
            If Directory.Exists(path) Then

            Else

                Directory.CreateDirectory(path)
            End If
            'step 2
            GetSetCreateRegistryKeyValue("Default", "temp_spdcd_bmp", REGKEYS.HKCR, "systemfileassociations\image\shell\save\save location", True)
        Else

            Directory.CreateDirectory(path)
        End If
        'Step 3
        WebDisplay("http://www.google.fr/m/images?mrestrict=xhtml&eosr=on&site=images&q=" & Uri.EscapeDataString(senseTextboxObject.Text))
        'restore previous registry value
        GetSetCreateRegistryKeyValue("Default", savinglocation, REGKEYS.HKCR, "systemfileassociations\image\shell\save\save location", True)
        'step 4
        Files = Directory.GetFiles(path)
        ' Each downloaded file is moved into BitmapDir, named after the item plus its own
        ' extension, and replaces any file with that name. For example, x.jpg for "Lait" becomes
        ' BitmapDir\Lait.jpg. A file that fails is skipped, and the last file moved is the one
        ' shown.
        For Each f As String In Files
            'change name
            Try
                fi = New FileInfo(f)
                filename = IO.Path.Combine(MyShopNew.BitmapDir, senseTextboxObject.Text & fi.Extension)
                If File.Exists(filename) Then File.Delete(filename)
                File.Move(f, filename)
                UpdateImage(filename)

            Catch ex As Exception
            End Try
        Next
        'step 5
        Try
            ' Removes the folder and anything left in it; errors are ignored.
            Directory.Delete(path, True)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Sip_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Sip.EnabledChanged
        If Sip.Enabled Then
            ' Trims the form's height down to the top edge of the panel, so all fields stay
            ' visible above it.
            Me.Height = Sip.Bounds.Top
        Else
            Me.Size = DefaultwindowSize()
        End If
    End Sub

    ''' <summary>
    ''' Text entry fields raise the input panel, while the aisle combo and the form itself lower it.
    ''' </summary>
    Private Sub SenseTextboxQte_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SenseTextboxQte.GotFocus
        Sip.Enabled = True
    End Sub

    Private Sub SenseTextboxUnite_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SenseTextboxUnite.GotFocus
        Sip.Enabled = True
    End Sub

    Private Sub SenseTextboxPrix_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles SenseTextboxPrix.GotFocus
        Sip.Enabled = True
    End Sub

    Private Sub senseComboRayons_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles senseComboRayons.GotFocus
        Sip.Enabled = False
    End Sub

    Private Sub senseTextboxObject_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles senseTextboxObject.GotFocus
        Sip.Enabled = True
    End Sub

    Private Sub FrmSpdcdItem_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        Sip.Enabled = False
    End Sub
End Class
