Namespace ClinicServicesDataModule

    ''' <summary>
    ''' The modal popup in which the user picks one of the participant's HIE records.
    ''' </summary>
    Friend NotInheritable Class HIERecordPicker
        Inherits Form

#Region "Fields"

        ''' <summary>
        ''' Read-only, single full-row selection and no add or delete rows, so CurrentRow is always
        ''' one real record of the bound table, the row Pick copies.
        ''' </summary>
        Private ReadOnly grdRecords As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
            .AllowUserToDeleteRows = False, .MultiSelect = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        ''' <summary>
        ''' Setting DialogResult on a button closes the modal form with that result when clicked, so
        ''' neither button needs a click handler.
        ''' </summary>
        Private ReadOnly btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
        Private ReadOnly btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

#End Region

#Region "Construction"

        Private Sub New(ByVal records As DataTable)
            ' Right-to-left flow puts Cancel, added first, at the right edge with OK to its left.
            Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
            pnlButtons.Controls.AddRange(New Control() {Me.btnCancel, Me.btnOK})
            Me.Text = "HIE Records"
            Me.Size = New Size(600, 300)
            Me.StartPosition = FormStartPosition.CenterParent
            ' Enter presses OK and Escape presses Cancel.
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnCancel
            ' The panel comes later in the collection, so it is docked first and the Fill grid
            ' takes only the space above it.
            Me.Controls.AddRange(New Control() {Me.grdRecords, pnlButtons})
            ' Binding a DataTable makes each grid row's DataBoundItem a DataRowView, the cast Pick
            ' relies on.
            Me.grdRecords.DataSource = records
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Shows the records; on OK, the picked record in a table of one row, else Nothing.
        ''' </summary>
        Public Shared Function Pick(ByVal records As DataTable, ByVal owner As IWin32Window) As DataTable
            ' A form shown with ShowDialog is not disposed on close, so Using disposes it here.
            Using picker As New HIERecordPicker(records)
                ' Cancel, closing the window, or an empty table with no current row all give
                ' Nothing.
                If picker.ShowDialog(owner) <> DialogResult.OK OrElse picker.grdRecords.CurrentRow Is Nothing Then Return Nothing
                ' Clone copies only the schema, so the result has the same columns; ImportRow then
                ' copies the chosen row into it, leaving the caller's table unchanged.
                Dim picked As DataTable = records.Clone()
                picked.ImportRow(DirectCast(picker.grdRecords.CurrentRow.DataBoundItem, DataRowView).Row)
                Return picked
            End Using
        End Function

#End Region

    End Class

End Namespace
