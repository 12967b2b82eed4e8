Namespace Infrastructure.Control

    ''' <summary>
    ''' A check box whose child controls are enabled while it is ticked (while it is unticked when
    ''' Reverse is set). Selected is the bindable form of Checked; a read-only box ignores clicks.
    ''' </summary>
    Public Class ToggleCheckBox
        Inherits CheckBox

        ''' <summary>
        ''' Raised when Selected changes; a binding on Selected listens to it.
        ''' </summary>
        Public Event SelectedChanged As EventHandler

        Private _childControl As Windows.Forms.Control
        Private _reverse As Boolean
        Private ReadOnly _childControls As New List(Of Windows.Forms.Control)

#Region "Properties"

        ''' <summary>
        ''' False when the risk code behind the box is not active for the participant's type.
        ''' </summary>
        Public Property ActiveControl As Boolean
        Public Property AllowNull As Boolean
        ''' <summary>
        ''' The code the box stands for (the risk code on the interview panel).
        ''' </summary>
        Public Property ControlName As Object

        Public Property ChildControl As Windows.Forms.Control
            Get
                Return Me._childControl
            End Get
            Set(ByVal value As Windows.Forms.Control)
                Me._childControl = value
                Me.EnableChildren()
            End Set
        End Property

        Public ReadOnly Property ChildControls As List(Of Windows.Forms.Control)
            Get
                Return Me._childControls
            End Get
        End Property

        Public Property Reverse As Boolean
            Get
                Return Me._reverse
            End Get
            Set(ByVal value As Boolean)
                Me._reverse = value
                Me.EnableChildren()
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return Not Me.AutoCheck
            End Get
            Set(ByVal value As Boolean)
                Me.AutoCheck = Not value
            End Set
        End Property

        Public Property IsReadOnly As Boolean
            Get
                Return Me.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                Me.ReadOnly = value
            End Set
        End Property

        <Bindable(True)>
        Public Property Selected As Boolean
            Get
                Return Me.Checked
            End Get
            Set(ByVal value As Boolean)
                Me.Checked = value
            End Set
        End Property

#End Region

        Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
            MyBase.OnCheckedChanged(e)
            Me.EnableChildren()
            RaiseEvent SelectedChanged(Me, e)
        End Sub

        Private Sub EnableChildren()
            Dim enable As Boolean = Me.Checked Xor Me._reverse
            If Me._childControl IsNot Nothing Then Me._childControl.Enabled = enable
            For Each child As Windows.Forms.Control In Me._childControls
                child.Enabled = enable
            Next
        End Sub

    End Class

End Namespace
