' A test form fills a checkable list with repeated module names and reports the checked ones in a
' message box when a button is clicked. Each item's image tracks its check state: index 1 means
' checked and index 0 means unchecked. A click on a checked item inside a narrow horizontal band
' shows a configure message for it.
Option Strict On
Option Explicit On 
Namespace RAPIER
Public Class TestListView

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub BtnViewSelectedModules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnViewSelectedModules.Click
        Dim LVItem As ListViewItem
        Dim strMSGBox As String
        ' Each checked item's text goes on its own line after a newline, so the message starts
        ' with a blank line.
        For Each LVItem In LVModules.CheckedItems
            strMSGBox = strMSGBox & vbNewLine & LVItem.Text
        Next
        MsgBox(strMSGBox)
    End Sub

    Private Sub TestListView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Seven names repeat four times, giving 28 items. Items added without an image are skipped
        ' by the image swap in the ItemCheck handler.
        LVModules.Items.Add("Module 1", 0)
        LVModules.Items.Add("Module 2")
        LVModules.Items.Add("Module 3", 0)
        LVModules.Items.Add("Module 4", 0)
        LVModules.Items.Add("Module 5")
        LVModules.Items.Add("Module 6")
        LVModules.Items.Add("Module 7", 0)
        LVModules.Items.Add("Module 1", 0)
        LVModules.Items.Add("Module 2")
        LVModules.Items.Add("Module 3", 0)
        LVModules.Items.Add("Module 4", 0)
        LVModules.Items.Add("Module 5")
        LVModules.Items.Add("Module 6")
        LVModules.Items.Add("Module 7", 0)
        LVModules.Items.Add("Module 1", 0)
        LVModules.Items.Add("Module 2")
        LVModules.Items.Add("Module 3", 0)
        LVModules.Items.Add("Module 4", 0)
        LVModules.Items.Add("Module 5")
        LVModules.Items.Add("Module 6")
        LVModules.Items.Add("Module 7", 0)
        LVModules.Items.Add("Module 1", 0)
        LVModules.Items.Add("Module 2")
        LVModules.Items.Add("Module 3", 0)
        LVModules.Items.Add("Module 4", 0)
        LVModules.Items.Add("Module 5")
        LVModules.Items.Add("Module 6")
        LVModules.Items.Add("Module 7", 0)
    End Sub

    Private Sub LVModules_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LVModules.MouseUp
        Dim intX As Integer
        Dim intXMax As Integer
        ' The band is a screen X range 15 pixels wide; with the form at 100 and the list at 8, it
        ' runs from 132 to 147, both ends excluded.
        intX = Form.ActiveForm.Left + LVModules.Left + 24
        intXMax = intX + 15
        ' The empty Catch absorbs the error raised when no item is selected.
        Try
            If LVModules.SelectedItems(0).ImageIndex = 1 Then
                If Cursor.Position.X > intX And Cursor.Position.X < intXMax Then
                    MsgBox("Configure: " & LVModules.SelectedItems(0).Text)
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub LVModules_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles LVModules.ItemCheck
        'switch the image index to the checked image and vice-versa
        Try
            If LVModules.Items.Item(e.Index).ImageIndex = 0 Or LVModules.Items.Item(e.Index).ImageIndex = 1 Then
                ' CurrentValue is the state before the toggle, so an item that is becoming checked
                ' gets image 1.
                If e.CurrentValue = CheckState.Unchecked Then
                    LVModules.Items.Item(e.Index).ImageIndex = 1
                ElseIf e.CurrentValue = CheckState.Checked Then
                    LVModules.Items.Item(e.Index).ImageIndex = 0
                End If
            End If
        Catch
        End Try
    End Sub


    Private Sub TestListView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
    End Sub

    Private Sub LVModules_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LVModules.MouseMove
    End Sub
End Class
End Namespace
