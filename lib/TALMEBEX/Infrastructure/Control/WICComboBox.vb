Imports TALMEBEX.Infrastructure.Interface

Namespace Infrastructure.Control

    ''' <summary>
    ''' A drop-down list of codes: it shows each code's Description and stores its Code.
    ''' NullableValue is the picked code, Nothing while none is picked; codes are matched ignoring
    ''' blanks and case.
    ''' </summary>
    Public Class WICComboBox
        Inherits ComboBox

        ''' <summary>
        ''' Raised when the picked code changes; a binding on NullableValue listens to it.
        ''' </summary>
        Public Event NullableValueChanged As EventHandler

        Public Sub New()
            Me.DropDownStyle = ComboBoxStyle.DropDownList
            Me.DisplayMember = "Description"
            Me.ValueMember = "Code"
        End Sub

        <Bindable(True)>
        Public Property NullableValue As Object
            Get
                Return If(Me.SelectedItem Is Nothing, Nothing, Me.FilterItemOnProperty(Me.SelectedItem, Me.ValueMember))
            End Get
            Set(ByVal value As Object)
                Dim index As Integer = -1
                For i As Integer = 0 To Me.Items.Count - 1
                    If value IsNot Nothing AndAlso value IsNot DBNull.Value AndAlso CStr(Me.FilterItemOnProperty(Me.Items(i), Me.ValueMember)).IsEqual(CStr(value)) Then index = i
                Next
                Me.SelectedIndex = index
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As System.EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent NullableValueChanged(Me, e)
        End Sub

    End Class

End Namespace
