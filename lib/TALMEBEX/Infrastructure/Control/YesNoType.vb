Namespace Infrastructure.Control

    ''' <summary>
    ''' A Yes / No answer that may also stay unanswered. NullableValue is True, False or Nothing;
    ''' clicking the ticked answer again clears it when CanBeNull is set and NoToggle is not.
    ''' </summary>
    Public Class YesNoType
        Inherits UserControl

        ''' <summary>
        ''' Raised when NullableValue changes; a binding on NullableValue listens to it.
        ''' </summary>
        Public Event NullableValueChanged As EventHandler

        Private WithEvents chkYes As New CheckBox With {.AutoCheck = False, .AutoSize = True, .Text = "Yes"}
        Private WithEvents chkNo As New CheckBox With {.AutoCheck = False, .AutoSize = True, .Text = "No", .Left = 45}
        Private _value As Boolean?

        Public Sub New()
            Me.Controls.Add(Me.chkYes)
            Me.Controls.Add(Me.chkNo)
            Me.CanBeNull = True
            Me.Size = New Size(89, 17)
        End Sub

#Region "Properties"

        Public Property CanBeNull As Boolean
        Public Property NoToggle As Boolean
        Public Property [ReadOnly] As Boolean

        Public Property YesText As String
            Get
                Return Me.chkYes.Text
            End Get
            Set(ByVal value As String)
                Me.chkYes.Text = value
            End Set
        End Property

        Public Property NoText As String
            Get
                Return Me.chkNo.Text
            End Get
            Set(ByVal value As String)
                Me.chkNo.Text = value
            End Set
        End Property

        ''' <summary>
        ''' True for Yes, False for No, Nothing while unanswered.
        ''' </summary>
        <Bindable(True)>
        Public Property NullableValue As Object
            Get
                Return Me._value
            End Get
            Set(ByVal value As Object)
                Dim answer As Boolean? = If(value Is Nothing OrElse value Is DBNull.Value, Nothing, CType(CBool(value), Boolean?))
                If Nullable.Equals(answer, Me._value) Then Return
                Me._value = answer
                Me.chkYes.Checked = answer.GetValueOrDefault()
                Me.chkNo.Checked = answer.HasValue AndAlso Not answer.Value
                RaiseEvent NullableValueChanged(Me, System.EventArgs.Empty)
            End Set
        End Property

#End Region

        Private Sub OnAnswerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkYes.Click, chkNo.Click
            If Me.ReadOnly Then Return
            Dim answer As Boolean = sender Is Me.chkYes
            If Me._value.HasValue AndAlso Me._value.Value = answer Then
                If Me.CanBeNull AndAlso Not Me.NoToggle Then Me.NullableValue = Nothing
            Else
                Me.NullableValue = answer
            End If
        End Sub

    End Class

End Namespace
