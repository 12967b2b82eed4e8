Namespace ClinicServicesDataModule

    ''' <summary>
    ''' The record-date navigator of a screen: previous, a combo of the records' dates, next, and
    ''' Add, Edit and Delete. Each button raises an event that the screen's base form handles.
    ''' The rights set by SetSecurity bound the buttons: Add is offered whenever it is allowed,
    ''' Edit and Delete when the screen switches them on within the rights. While EnableNavigation
    ''' is False (the record is not valid) the user can neither move nor add.
    ''' </summary>
    Public Class RecordNavigator
        Inherits UserControl

#Region "Fields"

        Private WithEvents _bindingSource As BindingSource
        Private _displayMember As String
        Private _enableNavigation As Boolean = True
        Private _canAdd As Boolean = True
        Private _canEdit As Boolean = True
        Private _canDelete As Boolean = True
        Private _refreshing As Boolean

        Private ReadOnly lblNavigator As New Label With {.AutoSize = True, .Location = New Point(6, 7)}
        Private WithEvents btnPrevious As New Button With {.Text = "<", .Location = New Point(86, 2), .Size = New Size(26, 23)}
        Private WithEvents cboNavigator As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(114, 3), .Width = 110}
        Private WithEvents btnNext As New Button With {.Text = ">", .Location = New Point(226, 2), .Size = New Size(26, 23)}
        Private WithEvents btnAdd As New Button With {.Text = "Add", .Location = New Point(264, 2), .Size = New Size(60, 23)}
        Private WithEvents btnEdit As New Button With {.Text = "Edit", .Location = New Point(326, 2), .Size = New Size(60, 23)}
        Private WithEvents btnDelete As New Button With {.Text = "Delete", .Location = New Point(388, 2), .Size = New Size(60, 23)}

#End Region

#Region "Events"

        Public Event AddItemClick As EventHandler
        Public Event EditItemClick As EventHandler
        Public Event DeleteItemClick As EventHandler
        Public Event MovePreviousItemClick As EventHandler
        Public Event MoveNextItemClick As EventHandler
        ''' <summary>The user picked a date in the combo.</summary>
        Public Event NavigatorSelectedIndexChanged As EventHandler
        Public Event EnableNavigationChanged As EventHandler

#End Region

#Region "Construction"

        Public Sub New()
            Me.Size = New Size(452, 28)
            Me.Controls.AddRange(New Control() {Me.lblNavigator, Me.btnPrevious, Me.cboNavigator, Me.btnNext, Me.btnAdd, Me.btnEdit, Me.btnDelete})
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' The records navigated; the combo lists their DisplayMember.
        ''' </summary>
        Public Property BindingSource As BindingSource
            Get
                Return Me._bindingSource
            End Get
            Set(ByVal value As BindingSource)
                Me._bindingSource = value
                Me.RefreshItems()
            End Set
        End Property

        Public Property DisplayMember As String
            Get
                Return Me._displayMember
            End Get
            Set(ByVal value As String)
                Me._displayMember = value
                Me.RefreshItems()
            End Set
        End Property

        ''' <summary>
        ''' The records' key member; the combo lists the DisplayMember texts.
        ''' </summary>
        Public Property ValueMember As String

        Public Property NavigatorLabelText As String
            Get
                Return Me.lblNavigator.Text
            End Get
            Set(ByVal value As String)
                Me.lblNavigator.Text = value
            End Set
        End Property

        Public Property NavigatorAddIsEnabled As Boolean
            Get
                Return Me.btnAdd.Enabled
            End Get
            Set(ByVal value As Boolean)
                Me.btnAdd.Enabled = value AndAlso Me._canAdd AndAlso Me._enableNavigation
            End Set
        End Property

        Public Property NavigatorEditIsEnabled As Boolean
            Get
                Return Me.btnEdit.Enabled
            End Get
            Set(ByVal value As Boolean)
                Me.btnEdit.Enabled = value AndAlso Me._canEdit
            End Set
        End Property

        Public Property NavigatorDeleteIsEnabled As Boolean
            Get
                Return Me.btnDelete.Enabled
            End Get
            Set(ByVal value As Boolean)
                Me.btnDelete.Enabled = value AndAlso Me._canDelete
            End Set
        End Property

        ''' <summary>Whether the Add button is shown.</summary>
        Public Property NavigatorAddIsUsed As Boolean
            Get
                Return Me.btnAdd.Visible
            End Get
            Set(ByVal value As Boolean)
                Me.btnAdd.Visible = value
            End Set
        End Property

        Public Property NavigatorEditIsUsed As Boolean
            Get
                Return Me.btnEdit.Visible
            End Get
            Set(ByVal value As Boolean)
                Me.btnEdit.Visible = value
            End Set
        End Property

        Public Property NavigatorDeleteIsUsed As Boolean
            Get
                Return Me.btnDelete.Visible
            End Get
            Set(ByVal value As Boolean)
                Me.btnDelete.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' False blocks previous, next, the date combo and Add (and the participant picker that
        ''' has this navigator as its child) while the record is not valid.
        ''' </summary>
        Public Property EnableNavigation As Boolean
            Get
                Return Me._enableNavigation
            End Get
            Set(ByVal value As Boolean)
                Me._enableNavigation = value
                Me.btnPrevious.Enabled = value
                Me.btnNext.Enabled = value
                Me.cboNavigator.Enabled = value
                Me.btnAdd.Enabled = value AndAlso Me._canAdd
                RaiseEvent EnableNavigationChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' The position of the date picked in the combo.
        ''' </summary>
        Friend ReadOnly Property SelectedPosition As Integer
            Get
                Return Me.cboNavigator.SelectedIndex
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Goes back to the first record (the newest, the current one) and lists the dates again.
        ''' </summary>
        Public Sub ResetCurrent()
            If Me._bindingSource IsNot Nothing AndAlso Me._bindingSource.Count > 0 Then Me._bindingSource.Position = 0
            Me.RefreshItems()
        End Sub

        ''' <summary>
        ''' Grants add, edit and delete.
        ''' </summary>
        Public Sub SetSecurity()
            Me.SetSecurity(True, True, True)
        End Sub

        ''' <summary>
        ''' Sets the rights: Add is offered when allowed (and navigation is); Edit and Delete are
        ''' withdrawn where not allowed.
        ''' </summary>
        Public Sub SetSecurity(ByVal canAdd As Boolean, ByVal canEdit As Boolean, ByVal canDelete As Boolean)
            Me._canAdd = canAdd
            Me._canEdit = canEdit
            Me._canDelete = canDelete
            Me.btnAdd.Enabled = canAdd AndAlso Me._enableNavigation
            Me.btnEdit.Enabled = Me.btnEdit.Enabled AndAlso canEdit
            Me.btnDelete.Enabled = Me.btnDelete.Enabled AndAlso canDelete
        End Sub

        ''' <summary>
        ''' Lists the records' dates (their DisplayMember) in the combo and selects the current
        ''' record. The combo holds the texts only: bound to the list it would keep a position of its
        ''' own, which Mono reads past the end when a record is removed. A list that is itself a
        ''' binding source (while a screen re-chains its sources) is not listed.
        ''' </summary>
        Private Sub RefreshItems()
            Me._refreshing = True
            Try
                Me.cboNavigator.Items.Clear()
                If Me._bindingSource Is Nothing OrElse TypeOf Me._bindingSource.List Is ICurrencyManagerProvider Then Return
                For Each item As Object In Me._bindingSource.List
                    Me.cboNavigator.Items.Add(If(String.IsNullOrEmpty(Me._displayMember), item, TypeDescriptor.GetProperties(item)(Me._displayMember).GetValue(item)))
                Next
                Me.SelectCurrent()
            Finally
                Me._refreshing = False
            End Try
        End Sub

        Private Sub SelectCurrent()
            If Me._bindingSource.Position < Me.cboNavigator.Items.Count Then Me.cboNavigator.SelectedIndex = Me._bindingSource.Position
        End Sub

#End Region

#Region "Event Handlers"

        Private Sub OnListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs) Handles _bindingSource.ListChanged
            Me.RefreshItems()
        End Sub

        Private Sub OnPositionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _bindingSource.PositionChanged
            Me._refreshing = True
            Try
                Me.SelectCurrent()
            Finally
                Me._refreshing = False
            End Try
        End Sub

        Private Sub cboNavigator_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboNavigator.SelectedIndexChanged
            If Me._refreshing OrElse Me.cboNavigator.SelectedIndex < 0 OrElse Me.cboNavigator.SelectedIndex = Me._bindingSource.Position Then Return
            RaiseEvent NavigatorSelectedIndexChanged(Me, EventArgs.Empty)
        End Sub

        Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdd.Click
            RaiseEvent AddItemClick(Me, EventArgs.Empty)
        End Sub

        Private Sub btnEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEdit.Click
            RaiseEvent EditItemClick(Me, EventArgs.Empty)
        End Sub

        Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
            RaiseEvent DeleteItemClick(Me, EventArgs.Empty)
        End Sub

        Private Sub btnPrevious_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrevious.Click
            RaiseEvent MovePreviousItemClick(Me, EventArgs.Empty)
        End Sub

        Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
            RaiseEvent MoveNextItemClick(Me, EventArgs.Empty)
        End Sub

#End Region

    End Class

End Namespace
