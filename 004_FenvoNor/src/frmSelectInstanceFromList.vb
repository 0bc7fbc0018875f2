Option Strict

Public Class frmSelectInstanceFromList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Function Execute(ByVal instances() As String) As String
        ListView.Items.Clear()
        Dim instance As String
        For Each instance In instances
            ListView.Items.Add(instance)
        Next
        If Me.ShowDialog() = DialogResult.OK Then
            ' OK is returned only with exactly one item selected, so index 0 exists.
            Return ListView.SelectedItems(0).Text
        End If
        Return Nothing
    End Function

    Private Sub ListView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.DoubleClick
        If ListView.SelectedItems.Count = 1 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If ListView.SelectedItems.Count = 1 Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            ' None keeps the dialog open. btnOK carries no DialogResult: Mono closes a modal form as
            ' soon as it is set, before this check.
            Me.DialogResult = DialogResult.None
        End If
    End Sub
End Class
