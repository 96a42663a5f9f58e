Imports System.IO
Imports System.Reflection
Imports Microsoft.Win32

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program the way a user does (MdlStart.Main) and plays a test's steps on its main
''' window, answering its dialogs as a user would: each answer queued is given to the next dialog.
''' </summary>
Public Module AppRun

    Public Const SettingsKey As String = "SoftWare\IxraZo"
    ''' <summary>Texts of the dialogs met, in order.</summary>
    Public ReadOnly Dialogs As New List(Of String)
    Private ReadOnly Answers As New Queue(Of Func(Of Form, Boolean))
    Private failure As Exception
    Private waitedOn As Form, waitedSince As DateTime

    Public Sub Answer(ParamArray buttons As String())
        For Each b As String In buttons
            Dim text As String = b
            Answers.Enqueue(Function(f) Press(f, text))
        Next
    End Sub

    ''' <summary>Queues a step run on the next dialog; it returns False to wait for another one.</summary>
    Public Sub AnswerWith(ByVal handler As Func(Of Form, Boolean))
        Answers.Enqueue(handler)
    End Sub

    ''' <summary>Types the text in the input box and presses OK.</summary>
    Public Sub AnswerInput(ByVal text As String)
        AnswerWith(Function(f)
                       If Not TypeOf f Is FrmInputBox Then Return False
                       CType(f, FrmInputBox).TextBoxInput.Text = text
                       Return Press(f, "OK")
                   End Function)
    End Sub

    ''' <summary>Fills the product or aisle dialog and presses OK.</summary>
    Public Sub EditDialog(ByVal name As String, Optional ByVal price As String = Nothing)
        AnswerWith(Function(f)
                       If Not TypeOf f Is FrmSpdcdItem Then Return False
                       Field(Of TextBox)(f, "senseTextboxObject").Text = name
                       If price IsNot Nothing Then Field(Of TextBox)(f, "SenseTextboxPrix").Text = price
                       Return Press(f, "OK")
                   End Function)
    End Sub

    ''' <summary>Sets the number box and presses OK.</summary>
    Public Sub NumberBox(ByVal value As Integer)
        AnswerWith(Function(f)
                       AllControls(f).OfType(Of NumericUpDown).Single.Value = value
                       Return Press(f, "OK")
                   End Function)
    End Sub

    Public Sub Run(ByVal args As String(), ByVal steps As Action(Of FrmStart))
        failure = Nothing
        Dialogs.Clear()
        MdlStart.CurrentSelectedItem = Nothing
        Dim started As Boolean = False
        Using timer As New Timer With {.Interval = 40}, answerer As Timer = NewAnswerer()
            AddHandler timer.Tick, Sub()
                                       Dim main As FrmStart = Application.OpenForms.OfType(Of FrmStart).FirstOrDefault
                                       If started OrElse TopDialog() IsNot Nothing OrElse main Is Nothing OrElse Not main.Visible Then Return
                                       started = True
                                       Try
                                           steps(main)
                                       Catch ex As Exception
                                           failure = ex
                                       End Try
                                       main.Close()
                                   End Sub
            timer.Start()
            MdlStart.Main(args)
        End Using
        Global.IxraZo.My.MyProject.Forms.FrmStart = Nothing
        Answers.Clear()
        If failure IsNot Nothing Then Throw New Exception("Step failed: " & failure.Message, failure)
    End Sub

    Private ReadOnly Handling As New List(Of Form)

    ''' <summary>
    ''' A timer that answers the top dialog. Mono does not re-enter a timer's Tick, so while one
    ''' dialog is being answered a fresh answerer serves the dialogs it opens.
    ''' </summary>
    Private Function NewAnswerer() As Timer
        Dim t As New Timer With {.Interval = 40}
        AddHandler t.Tick, Sub()
                               Dim top As Form = TopDialog()
                               If top Is Nothing OrElse Handling.Contains(top) Then Return
                               Handling.Add(top)
                               Using nested As Timer = NewAnswerer()
                                   AnswerDialog(top)
                               End Using
                               Handling.Remove(top)
                           End Sub
        t.Start()
        Return t
    End Function

    Private Function TopDialog() As Form
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            Dim f As Form = Application.OpenForms(i)
            If f.Visible AndAlso Not TypeOf f Is FrmStart Then Return f
        Next
        Return Nothing
    End Function

    ''' <summary>An unexpected dialog, or one left unanswered for 5 s, is recorded and dismissed.</summary>
    Private Sub AnswerDialog(ByVal f As Form)
        If Answers.Count > 0 Then
            Dim handler As Func(Of Form, Boolean) = Answers.Peek
            Answers.Dequeue()
            Dialogs.Add(DialogText(f))
            If handler(f) Then Return
            Answers.Enqueue(handler)
            For n As Integer = 1 To Answers.Count - 1
                Answers.Enqueue(Answers.Dequeue)
            Next
            Dialogs.RemoveAt(Dialogs.Count - 1)
            If waitedOn IsNot f Then waitedOn = f : waitedSince = Now
            If (Now - waitedSince).TotalSeconds < 5 Then Return
        End If
        Dialogs.Add("unanswered: " & DialogText(f))
        For Each t As String In {"No", "Cancel", "OK"}
            If Press(f, t) Then Return
        Next
        f.Close()
    End Sub

    Public Function DialogText(ByVal f As Form) As String
        Return f.Text & ": " & String.Join(" ", AllControls(f).OfType(Of Label).Select(Function(l) l.Text))
    End Function

    Public Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Public Function Press(ByVal f As Form, ByVal text As String) As Boolean
        Dim b As Button = AllControls(f).OfType(Of Button).FirstOrDefault(Function(x) x.Text.Replace("&", "") = text AndAlso x.Visible)
        If b Is Nothing Then Return False
        b.PerformClick()
        Return True
    End Function

    ''' <summary>Taps an item of a list: on its body, or on its right-hand box or arrow.</summary>
    Public Sub Tap(ByVal list As SenseListControl, ByVal item As SenseListControl.ISenseListItem, Optional ByVal right As Boolean = False)
        Dim r As Rectangle = item.ClientRectangle
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, If(right, r.Right - 8, r.X + 60), r.Y + r.Height \ 2, 0)
        Dim t As Type = GetType(Control)
        t.GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list, {e})
        t.GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list, {e})
    End Sub

    ''' <summary>Opens a menu the way a tap on it does (its Popup event).</summary>
    Public Sub Popup(ByVal menu As Menu)
        menu.GetType.GetMethod("OnPopup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(menu, {EventArgs.Empty})
    End Sub

    ''' <summary>Clicks a control the way the mouse does.</summary>
    Public Sub Click(ByVal c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>Lets the program run (timers, dialogs) until the condition holds, 10 s at most.</summary>
    Public Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim limit As DateTime = Now.AddSeconds(10)
        Do Until condition()
            If Now > limit Then Throw New TimeoutException("condition not met in 10 s")
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Public Function Items(ByVal list As SenseListControl) As List(Of SenseListControl.ISenseListItem)
        Return Enumerable.Range(0, list.Count).Select(Function(i) list.Item(i)).ToList
    End Function

    Public Function ItemNamed(ByVal list As SenseListControl, ByVal name As String) As SenseListControl.ISenseListItem
        Return Items(list).First(Function(i) i.Name = name OrElse (TypeOf i Is SensePanelItemBase AndAlso CType(i, SensePanelItemBase).PrimaryText = name))
    End Function

    Public Function Field(Of T)(ByVal owner As Object, ByVal name As String) As T
        Dim f As FieldInfo = owner.GetType.GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
        If f IsNot Nothing Then Return CType(f.GetValue(owner), T)
        Return CType(owner.GetType.GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase).GetValue(owner), T)
    End Function

    Public Function Header(ByVal frm As FrmStart) As String
        Return Field(Of Control)(frm, "senseHeaderCtrl").Text
    End Function

    Public Function Menu(ByVal frm As Form, ByVal name As String) As MenuItem
        Return Field(Of MenuItem)(frm, name)
    End Function

    Public Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "ixrazo-tests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>
    ''' Clears the program's settings, then sets those a quiet test run needs, and the given
    ''' name/value pairs.
    ''' </summary>
    Public Sub ResetSettings(ParamArray pairs As String())
        Registry.CurrentUser.DeleteSubKeyTree(SettingsKey, False)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(SettingsKey)
            key.SetValue("MsgChecking", "False")
            key.SetValue("AskForOnline", "False")
            key.SetValue("LastCheckUpDate", CStr(Date.Today))
            key.SetValue("SavePath", NewFolder())
            key.SetValue("ImageDir", NewFolder())
            For i As Integer = 0 To pairs.Length - 2 Step 2
                key.SetValue(pairs(i), pairs(i + 1))
            Next
        End Using
    End Sub

    Public Function Setting(ByVal name As String) As String
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(SettingsKey)
            Return CStr(key.GetValue(name))
        End Using
    End Function

    ''' <summary>
    ''' Saves a shop with aisles Fruits (Banana, Apple) and Dairy (Milk, recurring; Cheese), with
    ''' Banana x2 and Milk x1 on the list, through the program's own NewShop.Save.
    ''' </summary>
    Public Function MakeShop(ByVal folder As String, Optional ByVal name As String = "Test", Optional ByVal withList As Boolean = True) As String
        Dim shop As New NewShop With {.Name = name}
        Dim fruits As New Rayon With {.Nom = "Fruits", .KeyRayon = 1, .Ordre = 0}
        Dim dairy As New Rayon With {.Nom = "Dairy", .KeyRayon = 2, .Ordre = 1}
        shop.Rayons.AddRange({fruits, dairy})
        Dim banana As New Produit With {.Nom = "Banana", .KeyProduit = 1, .Rayon = fruits, .KeyRayon = 1, .Prix = 2, .Unite = "kg", .Ordre = 0}
        Dim apple As New Produit With {.Nom = "Apple", .KeyProduit = 2, .Rayon = fruits, .KeyRayon = 1, .Prix = 3, .Unite = "kg", .Ordre = 1}
        Dim milk As New Produit With {.Nom = "Milk", .KeyProduit = 3, .Rayon = dairy, .KeyRayon = 2, .Prix = 1, .Unite = "l", .Recycle = True, .Ordre = 0}
        Dim cheese As New Produit With {.Nom = "Cheese", .KeyProduit = 4, .Rayon = dairy, .KeyRayon = 2, .Prix = 5, .Unite = "kg", .Ordre = 1}
        shop.Produits.AddRange({banana, apple, milk, cheese})
        If withList Then
            shop.Prodlst.Add(New ProdList With {.Produit = banana, .Qte = "2"})
            shop.Prodlst.Add(New ProdList With {.Produit = milk, .Qte = "1"})
        End If
        Dim file As String = Path.Combine(folder, name & ".spdcd")
        shop.Save(file, shop)
        Return file
    End Function

    Public Function OpenShop(ByVal file As String) As NewShop
        Return New NewShop().Open(file, Nothing, True)
    End Function

End Module
