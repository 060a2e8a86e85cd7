''' <summary>
''' Shows a pick-list of LED numbers for the NumericUpDown passed in. It fills a grid with each
''' entry of UCCNCplugin.aLEDDescription from 0 to MaxLED whose description is not a bare "|",
''' selects the row matching the field's current value, then sorts the grid numerically by ID.
''' Double-clicking a row writes that ID back into the field and closes the window. Its position is
''' restored from and saved to ConfigForm.HelpWindowPos, but only when the point lies inside the
''' primary screen's working area.
''' </summary>
Public Class HelpLED
    Private HelpField As NumericUpDown

    Public Sub New(ByVal sender As Object)
        InitializeComponent()
        Me.HelpField = sender
    End Sub

    Private Sub HelpLED_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Override yr location with last known location
        If Screen.PrimaryScreen.WorkingArea.Contains(ConfigForm.HelpWindowPos) Then
            Me.Location = ConfigForm.HelpWindowPos
        End If

        Dim currentRow As Integer = -1
        Dim count As Integer = 0
        For i = 0 To UCCNCplugin.MaxLED
            If UCCNCplugin.aLEDDescription(i) <> "|" Then
                ' The index is prefixed and the text split on "|", so index 5 with "Run|Spindle
                ' on" becomes the cells {"5","Run","Spindle on"}.
                Dim row() As String = (i.ToString & "|" & UCCNCplugin.aLEDDescription(i)).Split("|"c)
                dgvLED.Rows.Add(row)
                If HelpField.Value = i Then
                    ' count, not i, is the grid row index, because skipped entries add no row.
                    currentRow = count
                End If
                count += 1
            End If
        Next

        If currentRow >= 0 Then
            dgvLED.Rows(currentRow).Selected = True
            dgvLED.CurrentCell = dgvLED.Rows(currentRow).Cells(0)
        End If
        ' Sorting goes through dgvLED_SortCompare, so ID 10 comes after 9 rather than after 1.
        dgvLED.Sort(dgvLED.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
    End Sub

    Private Sub dgvLED_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvLED.DoubleClick
        ' The ID cell holds text, so it is converted back to a number before it is written into
        ' the field.
        HelpField.Value = Convert.ToInt32(dgvLED.CurrentRow.Cells("colID").Value.ToString)
        Me.Close()
    End Sub

    Private Sub dgvLED_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles dgvLED.SortCompare
        ' Try to sort based on the ID column.
        If e.Column.Name = "colID" Then
            ' IDs are compared as integers: "10" against "9" gives 1, where a plain string compare
            ' would give -1.
            Dim intID1 As Integer = Convert.ToInt32(e.CellValue1.ToString())
            Dim intID2 As Integer = Convert.ToInt32(e.CellValue2.ToString())
            e.SortResult = 0
            If intID1 > intID2 Then
                e.SortResult = 1
            ElseIf intID1 < intID2 Then
                e.SortResult = -1
            End If
        Else
            e.SortResult = String.Compare(e.CellValue1.ToString(), e.CellValue2.ToString())
        End If
        ' Mark the event as handled so no further
        ' sort processing is done on the event.
        e.Handled = True
    End Sub

    Private Sub HelpLED_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'Overwrite yr location in our global
        If Screen.PrimaryScreen.WorkingArea.Contains(Me.Location) Then
            ConfigForm.HelpWindowPos = Me.Location
        End If
    End Sub
End Class
