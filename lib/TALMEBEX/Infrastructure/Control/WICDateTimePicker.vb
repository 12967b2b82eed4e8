Namespace Infrastructure.Control

    ''' <summary>
    ''' A date picker that may hold no date: NullableValue is the picked date or Nothing, and the box
    ''' is empty while it is Nothing. Delete or Backspace clears the date.
    ''' </summary>
    Public Class WICDateTimePicker
        Inherits DateTimePicker

        ''' <summary>
        ''' Raised when NullableValue changes; a binding on NullableValue listens to it.
        ''' </summary>
        Public Event NullableValueChanged As EventHandler

        Private _value As Date?
        Private _showing As Boolean

        Public Sub New()
            Me.Format = DateTimePickerFormat.Custom
            Me.CustomFormat = " "
        End Sub

        <Bindable(True)>
        Public Property NullableValue As Object
            Get
                Return Me._value
            End Get
            Set(ByVal value As Object)
                Dim picked As Date? = If(value Is Nothing OrElse value Is DBNull.Value, Nothing, CType(CDate(value), Date?))
                If Nullable.Equals(picked, Me._value) Then Return
                Me._value = picked
                Me._showing = True
                If picked.HasValue Then Me.Value = picked.Value
                Me._showing = False
                Me.CustomFormat = If(picked.HasValue, "MM/dd/yyyy", " ")
                RaiseEvent NullableValueChanged(Me, System.EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnValueChanged(ByVal eventargs As System.EventArgs)
            MyBase.OnValueChanged(eventargs)
            If Not Me._showing Then Me.NullableValue = Me.Value.Date
        End Sub

        ''' <summary>
        ''' Picking the date the empty box already holds underneath still sets it.
        ''' </summary>
        Protected Overrides Sub OnCloseUp(ByVal eventargs As System.EventArgs)
            MyBase.OnCloseUp(eventargs)
            Me.NullableValue = Me.Value.Date
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back Then Me.NullableValue = Nothing
        End Sub

    End Class

End Namespace
