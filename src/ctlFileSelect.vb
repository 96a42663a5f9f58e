' Lists the folders of one directory, plus its files in file mode, in either a standard ListView
' or a touch panel list, and reports the tapped entry through the selection event. Setting
' DirectoryName or FileName fills the list by calling populateFolder, and then populateFiles only
' when FileOrDirectorySelect is FILE. Tapping ".." or a folder clears the list and repeats that
' pair for the new path. Both fill methods read UseWindowsListView to choose the list they fill,
' so that property and FileOrDirectorySelect should be set before a path is assigned.
Imports Microsoft.WindowsCE.Forms
''' <summary>
''' Touch picker for folders and files. It reports the result only through FileorDirectory_Selected
''' and hides itself first; a cancel is reported as an empty path with type NONE.
''' </summary>
Public Class ctlFileSelect
    Public Enum FileOrDirectory
        NONE = 0
        FILE = 1
        DIRECTORY = 2
    End Enum
    ''' <summary>
    ''' The mode decides whether files are listed at all and which taps end the selection; changing
    ''' it does not refill the list until the next navigation.
    ''' </summary>
    Private pFileOrDirectorySelect As FileOrDirectory
    Private pFileName As String
    Private pDirectoryName As String
    Public Event FileorDirectory_Selected(ByVal FileOrDir As String, ByVal OutType As FileOrDirectory)
    ''' <summary>
    ''' Extensions are matched against FileInfo.Extension, so they need the leading dot, for example
    ''' ".txt". An empty list accepts every file.
    ''' </summary>
    Private pFileExt As New List(Of String)
    ''' <summary>
    ''' List.Find passes only the candidate element to its predicate, so populateFiles stores each
    ''' file's extension here just before calling Find with FindExt.
    ''' </summary>
    Private ExtToFind As String
    Private pUseWindowsListView As Boolean
    Private LargeImage As New ImageList
    Private SmallImage As New ImageList

    ''' <summary>
    ''' The setter hides the list that will not be used; in ListView mode the single column takes
    ''' the control's Width at the moment the property is set.
    ''' </summary>
    Public Property UseWindowsListView() As Boolean
        Get
            Return pUseWindowsListView
        End Get
        Set(ByVal value As Boolean)
            pUseWindowsListView = value

            ' Alloue à la bonne liste d'afficher
            If value Then
                senseFileList.Hide()

                ' The order of the adds makes index 0 the folder image and index 1 the file image;
                ' the populate methods and the ListView selection handler rely on these indices to
                ' tell folders from files.
                SmallImage.Images.Add(My.Resources.folder)
                SmallImage.Images.Add(My.Resources.file)
                SmallImage.ImageSize = New Size(MyShopNew.SmallImageSize, MyShopNew.SmallImageSize)

                LargeImage.ImageSize = New Size(MyShopNew.BigImageSize, MyShopNew.BigImageSize)
                LargeImage.Images.Add(My.Resources.folder)
                LargeImage.Images.Add(My.Resources.file)

                With ListViewFileList
                    .FullRowSelect = True
                    .View = View.Details
                    .Columns.Add("", Me.Width, HorizontalAlignment.Left)
                    .Dock = DockStyle.Fill
                    .SmallImageList = SmallImage
                    .LargeImageList = LargeImage
                End With

            Else
                ListViewFileList.Hide()
            End If

            'ET C'est TOUT!!!!!
        End Set
    End Property
    ''' <summary>
    ''' The directory is derived from the file only when none has been set yet; otherwise the
    ''' existing directory is listed, not the file's own folder.
    ''' </summary>
    Property FileName() As String
        Get
            Return pFileName
        End Get
        Set(ByVal myFileName As String)
            pFileName = myFileName
            If pDirectoryName = "" Then
                pDirectoryName = New IO.FileInfo(pFileName).Directory.ToString
            End If
            populateFolder(pDirectoryName)
            If pFileOrDirectorySelect = FileOrDirectory.FILE Then populateFiles(pDirectoryName)
        End Set
    End Property

    Property DirectoryName() As String
        Get
            Return pDirectoryName
        End Get
        Set(ByVal myDirectoryName As String)
            ' A missing path falls back to the Personal folder, so this setter never hands a
            ' nonexistent directory to the populate methods.
            If IO.Directory.Exists(myDirectoryName) Then
                pDirectoryName = myDirectoryName
            Else
                pDirectoryName = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            End If
            populateFolder(pDirectoryName)
            If pFileOrDirectorySelect = FileOrDirectory.FILE Then populateFiles(pDirectoryName)
        End Set
    End Property

    Property FileOrDirectorySelect() As FileOrDirectory
        Get
            Return pFileOrDirectorySelect
        End Get
        Set(ByVal type As FileOrDirectory)
            pFileOrDirectorySelect = type
        End Set
    End Property

    Private Sub ctlFileSelect_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Closing()
    End Sub

    ''' <summary>
    ''' Keeps the cancel button covering the whole button panel after every resize.
    ''' </summary>
    Private Sub ctlFileSelect_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        senseButtonCancel.Size = PanelButton.Size
        senseButtonCancel.Location = New Point(0, 0)
    End Sub
    ''' <summary>
    ''' Appends the filtered, sorted files after the folder rows that populateFolder added, so it
    ''' must run after populateFolder on a list that was cleared beforehand. Files get image index 1
    ''' or a plain SensePanelItem, which the click handlers read as a file.
    ''' </summary>
    Private Function populateFiles(ByVal myDir As String) As Boolean
        Dim retval As Boolean
        Patientez(True)
        If UseWindowsListView Then
            ListViewFileList.BeginUpdate()
        End If
        Dim files() As String = IO.Directory.GetFiles(myDir)
        ' A nonzero Length converts to True, so the sort is skipped only for an empty folder.
        If files.Length Then Array.Sort(files)
        For Each s As String In files
            Dim _files As System.IO.FileInfo = New IO.FileInfo(s)

            ExtToFind = _files.Extension
            Dim GoodExt As Boolean = False
            ' Example: with FileExt holding ".JPG", "a.jpg" has Extension ".jpg", the
            ' case-insensitive compare returns 0 and the file is shown, while "b.png" finds no
            ' match and is skipped.
            If pFileExt.Count = 0 Then
                GoodExt = True
            ElseIf pFileExt.Find(AddressOf FindExt) IsNot Nothing Then
                GoodExt = True
            Else
                GoodExt = False
            End If

            If GoodExt Then
                If UseWindowsListView Then

                    Dim lvi As New ListViewItem(s)
                    With lvi
                        .SubItems(0).Text = s
                        .Tag = s
                        .Text = New IO.FileInfo(s).Name
                        .ImageIndex = 1
                    End With

                    'Ajoute à la liste)
                    ListViewFileList.Items.Add(lvi)

                Else
                    Dim itm As New StedySoft.SenseSDK.SensePanelItem()
                    With itm
                        .Tag = s
                        .PrimaryText = New IO.FileInfo(s).Name
                        .Thumbnail = My.Resources.file
                        .ShowSeparator = True
                        .ButtonAnimation = True
                        AddHandler itm.OnClick, AddressOf itm_Onclick
                    End With
                    senseFileList.AddItem(itm)
                End If
            End If
        Next
        If UseWindowsListView Then ListViewFileList.EndUpdate()
        Patientez(False)

        Return retval
    End Function

    Private Function FindExt(ByVal fileExt As String) As Boolean
        Return String.Compare(fileExt, ExtToFind, True) = 0
    End Function
    ''' <summary>
    ''' Writes the path into the header, then adds a ".." row unless the path is the root "\", then
    ''' one row per sorted subfolder; it does not clear the list, so each caller clears it first.
    ''' </summary>
    Private Function populateFolder(ByVal myDir As String) As Boolean
        Dim retval As Boolean
        Patientez(True)
        StedySoft.SenseSDK.DrawingCE.SenseColors.Header = Color.Black
        senseHeaderCtrl.Text = myDir
        senseHeaderCtrl.Update()

        Dim Subdirs() As String
        If UseWindowsListView Then
            ListViewFileList.BeginUpdate()
        End If
        Subdirs = IO.Directory.GetDirectories(myDir)
        If Subdirs.Length Then Array.Sort(Subdirs)
        Dim DirParent As IO.DirectoryInfo
        Dim myParent As String = ""
        DirParent = New IO.DirectoryInfo(myDir).Parent
        If Not (DirParent Is Nothing) Then
            myParent = DirParent.FullName
        End If

        ' The root has no parent, so no ".." row is added there. Elsewhere the row is tagged with
        ' the parent's full path and uses the folder image, so in ListView mode it navigates like
        ' any folder.
        If myDir <> "\" Then
            If UseWindowsListView Then
                Dim lvi As New ListViewItem(myParent)
                With lvi
                    .SubItems(0).Text = myParent
                    .Tag = myParent
                    .Text = ".."
                    .ImageIndex = 0
                End With
                'Ajoute à la liste)
                ListViewFileList.Items.Add(lvi)
            Else
                ' ".." is a plain SensePanelItem, not a SensePanelMoreItem, so itm_Onclick can
                ' only tell it from a file by its ".." text.
                Dim itm As New StedySoft.SenseSDK.SensePanelItem()
                With itm
                    .Tag = myParent
                    .PrimaryText = ".."
                    .Thumbnail = My.Resources.folder
                    .ShowSeparator = True
                    .ButtonAnimation = True
                End With
                AddHandler itm.OnClick, AddressOf itm_Onclick
                senseFileList.AddItem(itm)
            End If
        End If

        For Each s As String In Subdirs
            If UseWindowsListView Then
                Dim lvi As New ListViewItem(s)
                With lvi
                    .SubItems(0).Text = s
                    .Tag = s
                    .Text = New IO.DirectoryInfo(s).Name
                    .ImageIndex = 0
                End With
                ListViewFileList.Items.Add(lvi)
            Else
                Dim itm As New StedySoft.SenseSDK.SensePanelMoreItem()
                With itm
                    .Tag = s
                    .PrimaryText = New IO.DirectoryInfo(s).Name
                    .Thumbnail = My.Resources.folder
                    .ProcessEntireButton = False
                    .ShowSeparator = True
                    .ButtonAnimation = True
                End With
                AddHandler itm.OnClick, AddressOf itm_Onclick
                senseFileList.AddItem(itm)
            End If
        Next
        If UseWindowsListView Then ListViewFileList.EndUpdate()
        Patientez(False)

        Return retval
    End Function

    ''' <summary>
    ''' Only folder rows are SensePanelMoreItem, so the cast holds for the items this control
    ''' builds.
    ''' </summary>
    Private Sub OnShowItemChildren(ByVal Sender As StedySoft.SenseSDK.SenseListControl.ISenseListItem)
        Dim m As StedySoft.SenseSDK.SensePanelMoreItem = CType(Sender, StedySoft.SenseSDK.SensePanelMoreItem)

        ' The list is refilled for the tapped folder only while the item has no children of its
        ' own; the folder's entries replace the current ones, as for "..".
        If (m.Children.Count = 0) Then
            senseFileList.Clear()
            populateFolder(CStr(m.Tag))
            If pFileOrDirectorySelect = FileOrDirectory.FILE Then populateFiles(CStr(m.Tag))
        End If
    End Sub

    ''' <summary>
    ''' The exact type checks keep folder rows, which are SensePanelMoreItem, out of the
    ''' SensePanelItem branch. A folder tap ends the selection only in DIRECTORY mode and is
    ''' otherwise ignored here. A ".." tap navigates up and raises nothing, and any other item is
    ''' reported as a file.
    ''' </summary>
    Private Sub itm_Onclick(ByVal Sender As Object)
        Dim FileOrDir As String = ""
        Dim DirOrFileInType As FileOrDirectory
        If Sender.GetType Is GetType(StedySoft.SenseSDK.SensePanelMoreItem) Then
            'Directory!
            If FileOrDirectorySelect <> FileOrDirectory.DIRECTORY Then
                Exit Sub
            End If
            Dim itm As StedySoft.SenseSDK.SensePanelMoreItem = CType(Sender, StedySoft.SenseSDK.SensePanelMoreItem)
            FileOrDir = CStr(itm.Tag)
            DirOrFileInType = FileOrDirectory.DIRECTORY
        ElseIf Sender.GetType Is GetType(StedySoft.SenseSDK.SensePanelItem) Then
            Dim itm As StedySoft.SenseSDK.SensePanelItem = CType(Sender, StedySoft.SenseSDK.SensePanelItem)
            If itm.PrimaryText = ".." Then
                senseFileList.Clear()
                populateFolder(CStr(itm.Tag))
                If (pFileOrDirectorySelect = FileOrDirectory.FILE) Then
                    populateFiles(CStr(itm.Tag))
                End If
                Exit Sub
            Else
                FileOrDir = CStr(itm.Tag)
                DirOrFileInType = FileOrDirectory.FILE
            End If
        End If

        Me.Hide()
        RaiseEvent FileorDirectory_Selected(FileOrDir, DirOrFileInType)
    End Sub

    ''' <summary>
    ''' Handlers are attached after InitializeComponent because the controls do not exist before it
    ''' runs.
    ''' </summary>
    Sub New()
        InitializeComponent()
        AddHandler senseFileList.OnShowItemChildren, AddressOf OnShowItemChildren
        AddHandler senseButtonCancel.Click, AddressOf senseButtonCancel_Click

        senseFileList.Dock = DockStyle.Fill
        senseFileList.Show()
    End Sub

    Private Sub senseButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The NONE type and empty path are how the host tells a cancel apart from a real selection.
        RaiseEvent FileorDirectory_Selected("", FileOrDirectory.NONE)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The setter keeps the caller's list object itself, so later changes the caller makes to that
    ''' list change the filtering.
    ''' </summary>
    Public Property FileExt() As List(Of String)
        Get
            Return pFileExt
        End Get
        Set(ByVal myext As List(Of String))
            pFileExt = myext
        End Set
    End Property

    ''' <summary>
    ''' Runs from both Close and the Disposed handler, so a control that was closed and then
    ''' disposed passes through it twice.
    ''' </summary>
    Private Sub Closing()
        senseHeaderCtrl.Dispose()
        RemoveHandler senseFileList.OnShowItemChildren, AddressOf OnShowItemChildren
        senseFileList.Clear()
    End Sub

    Public Sub Close()
        Closing()
        Me.Hide()
    End Sub

    ''' <summary>
    ''' The tapped item is read before the list is cleared, so its Tag survives the refill.
    ''' </summary>
    Private Sub ListViewFileList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListViewFileList.SelectedIndexChanged
        Dim s As String = ""
        Dim DirOrFile As FileOrDirectory
        Dim vw As ListView = DirectCast(sender, ListView)
        If vw.SelectedIndices.Count = 0 Then Exit Sub

        Dim itmChild As ListViewItem = vw.Items(vw.SelectedIndices(0))
        ListViewFileList.Update()

        ' Folder rows, and the ".." row, are always opened first. In DIRECTORY mode they are then
        ' also reported: tapping "\Temp" refills the list with the contents of "\Temp", then hides
        ' the control and raises ("\Temp", DIRECTORY). So in that mode tapping ".." selects the
        ' parent folder.
        If (itmChild.ImageIndex = 0) Then 'c'est un répertoire, on doit alors le continuer

            ListViewFileList.Items.Clear()
            populateFolder(CStr(itmChild.Tag))
            If pFileOrDirectorySelect = FileOrDirectory.FILE Then populateFiles(CStr(itmChild.Tag))
            If FileOrDirectorySelect <> FileOrDirectory.DIRECTORY Then Exit Sub
            s = CStr(itmChild.Tag)
            DirOrFile = FileOrDirectory.DIRECTORY
        ElseIf itmChild.ImageIndex = 1 Then 'file!
            ' A file row is reported only in FILE mode; since files are listed only in that mode,
            ' this test passes for every file row shown.
            If FileOrDirectorySelect <> FileOrDirectory.FILE Then Exit Sub
            s = CStr(itmChild.Tag)
            DirOrFile = FileOrDirectory.FILE
        End If

        Me.Hide()
        RaiseEvent FileorDirectory_Selected(s, DirOrFile)
    End Sub
End Class
