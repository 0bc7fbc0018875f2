''' <summary>
''' Calendar popup for ctlTextDate. Picking a date stores the end of the selected range, sets
''' DialogResult to OK and closes the form, while the cancel button closes it with Cancel. Callers
''' read MyDate after ShowDialog.
''' </summary>
Public Class frmDate

    Private fDate As Date

    Public ReadOnly Property MyDate() As Date
        Get
            Return fDate
        End Get
    End Property

    Private Sub Calendar_DateSelected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles Calendar.DateSelected
        fDate = e.End
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btn_Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
