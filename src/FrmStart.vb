' Opens shop files into the shared MyShopNew and wires the form's list control to its expand and
' collapse handlers for as long as the form is open. Load attaches three handlers, Closing
' detaches them, clears the list and calls CheckForSaveNeeded(True), and Closed then disposes the
' list.
Imports System.IO
Imports StedySoft.SenseSDK
Imports StedySoft.SenseSDK.DrawingCE
Imports Microsoft.WindowsCE.Forms
Partial Public Class FrmStart
    Inherits System.Windows.Forms.Form

    Dim WithEvents SenseButtonDown As StedySoft.SenseSDK.SenseButtonControl
    Dim WithEvents senseButtonUp As StedySoft.SenseSDK.SenseButtonControl
    Private WithEvents FileSelect As ctlFileSelect


    Private Sub FrmStart_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Disposal waits for Closed, which follows Closing, where the list was already cleared and
        ' detached.
        senseListCtrl.Dispose()
    End Sub

    Private Sub FrmStart_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' These are the same three handlers attached in Load.
        RemoveHandler senseListCtrl.OnBeforeShowItemChildren, AddressOf OnBeforeShowItemChildren
        RemoveHandler senseListCtrl.OnShowItemChildren, AddressOf OnShowItemChildren
        RemoveHandler senseListCtrl.OnHideItemChildren, AddressOf OnHideItemChildren
        senseListCtrl.Clear()

        CheckForSaveNeeded(True)
    End Sub

    Private Sub FrmStart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        AddHandler senseListCtrl.OnBeforeShowItemChildren, AddressOf OnBeforeShowItemChildren
        AddHandler senseListCtrl.OnShowItemChildren, AddressOf OnShowItemChildren
        AddHandler senseListCtrl.OnHideItemChildren, AddressOf OnHideItemChildren

    End Sub

    Private Function Shop_open(Optional ByVal filename As String = "") As Boolean
        ' A missing file returns False before the wait indicator is shown.
        If Not File.Exists(filename) Then Return False

        Patientez(True)
        ' Open runs on a fresh NewShop, so after a failed open MyShopNew is still the previously
        ' opened shop.
        Dim ShopToOpen As New NewShop
        Dim openedShop As NewShop = ShopToOpen.Open(filename, senseHeaderCtrl)
        ' The wait indicator is cleared before the result check, so both outcomes leave it off.
        Patientez(False)
        If openedShop Is Nothing Then
            SenseAPIs.SenseMessageBox.Show(Translate("open_failed"), Translate("opening"), SenseMessageBoxButtons.OK)
            Return False
        End If
        MyShopNew = openedShop

        ' UpdateIhm runs whether or not synchronise does.
        If CBool(MyShopNew.WebSync) Then
            synchronise()
        End If
        UpdateIhm()
        Return True

    End Function

End Class
