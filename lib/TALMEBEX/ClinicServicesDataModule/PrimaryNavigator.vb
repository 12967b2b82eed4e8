Namespace ClinicServicesDataModule

    ''' <summary>
    ''' The participant picker of the header: a record navigator over the family's participants
    ''' (previous, a combo of their names, next) that moves the header's binding source itself. It
    ''' is blocked while its child (record) navigator blocks navigation.
    ''' </summary>
    Public Class PrimaryNavigator
        Inherits RecordNavigator

#Region "Fields"

        Private WithEvents _mychildNavigator As RecordNavigator

#End Region

#Region "Construction"

        Public Sub New()
            Me.Size = New Size(256, 28)
            Me.NavigatorLabelText = "Participant"
            Me.DisplayMember = "FirstName"
            Me.NavigatorAddIsUsed = False
            Me.NavigatorEditIsUsed = False
            Me.NavigatorDeleteIsUsed = False
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' The record navigator whose EnableNavigation also blocks picking another participant.
        ''' </summary>
        Public Property MychildNavigator As RecordNavigator
            Get
                Return Me._mychildNavigator
            End Get
            Set(ByVal value As RecordNavigator)
                Me._mychildNavigator = value
                Me.OnChildNavigationChanged(value, EventArgs.Empty)
            End Set
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Picks the participant at the position, if it is another one in the list. The child
        ''' navigator first goes back to its first record, so the new participant's records open on
        ''' their newest one: Mono keeps the old position for the new list, and throws when it is
        ''' past its end.
        ''' </summary>
        Private Sub MoveTo(ByVal position As Integer)
            If position < 0 OrElse position >= Me.BindingSource.Count OrElse position = Me.BindingSource.Position Then Return
            If Me._mychildNavigator IsNot Nothing Then Me._mychildNavigator.ResetCurrent()
            Me.BindingSource.Position = position
        End Sub

#End Region

#Region "Event Handlers"

        Private Sub OnChildNavigationChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _mychildNavigator.EnableNavigationChanged
            Me.EnableNavigation = Me._mychildNavigator Is Nothing OrElse Me._mychildNavigator.EnableNavigation
        End Sub

        Private Sub OnPick(ByVal sender As Object, ByVal e As EventArgs) Handles Me.NavigatorSelectedIndexChanged
            Me.MoveTo(Me.SelectedPosition)
        End Sub

        Private Sub OnMovePrevious(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MovePreviousItemClick
            Me.MoveTo(Me.BindingSource.Position - 1)
        End Sub

        Private Sub OnMoveNext(ByVal sender As Object, ByVal e As EventArgs) Handles Me.MoveNextItemClick
            Me.MoveTo(Me.BindingSource.Position + 1)
        End Sub

#End Region

    End Class

End Namespace
