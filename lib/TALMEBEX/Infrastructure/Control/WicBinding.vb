Namespace Infrastructure.Control

    ''' <summary>
    ''' A binding that carries Nothing (or DBNull) to and from nullable properties: Nothing shows as an
    ''' empty text, an unticked box or an unanswered control, and an empty answer is stored as Nothing.
    ''' It writes the value back as soon as the control changes, so validation sees every answer.
    ''' </summary>
    Public Class WicBinding
        Inherits Binding

        Public Sub New(ByVal propertyName As String, ByVal dataSource As Object, ByVal dataMember As String, ByVal formattingEnabled As Boolean)
            MyBase.New(propertyName, dataSource, dataMember, formattingEnabled)
            Me.DataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
        End Sub

#Region "Conversion"

        Protected Overrides Sub OnFormat(ByVal cevent As ConvertEventArgs)
            If cevent.Value Is Nothing OrElse cevent.Value Is DBNull.Value Then
                If cevent.DesiredType Is GetType(String) Then
                    cevent.Value = String.Empty
                ElseIf cevent.DesiredType Is GetType(Boolean) Then
                    cevent.Value = False
                Else
                    cevent.Value = Nothing
                End If
            ElseIf TypeOf cevent.Value Is DateTimeOffset Then
                cevent.Value = CType(cevent.Value, DateTimeOffset).DateTime
            End If
            MyBase.OnFormat(cevent)
        End Sub

        Protected Overrides Sub OnParse(ByVal cevent As ConvertEventArgs)
            ' Mono keeps a binding taken out of its control's DataBindings listening to the control:
            ' such a binding writes back the value its data source already holds.
            If Me.Control.DataBindings(Me.PropertyName) IsNot Me Then
                cevent.Value = Me.StoredValue()
                Return
            End If
            MyBase.OnParse(cevent)
            Dim target As Type = If(Nullable.GetUnderlyingType(cevent.DesiredType), cevent.DesiredType)
            If cevent.Value Is DBNull.Value OrElse (target IsNot GetType(String) AndAlso String.IsNullOrWhiteSpace(Convert.ToString(cevent.Value))) Then
                cevent.Value = Nothing
            ElseIf target IsNot GetType(String) AndAlso target IsNot GetType(Object) Then
                Try
                    If target Is GetType(DateTimeOffset) Then
                        cevent.Value = New DateTimeOffset(CDate(cevent.Value))
                    Else
                        cevent.Value = Convert.ChangeType(cevent.Value, target)
                    End If
                Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                    ' A text that is no value of the property's type leaves the property as it was.
                    cevent.Value = Me.StoredValue()
                End Try
            End If
        End Sub

        Private Function StoredValue() As Object
            Return Me.BindingManagerBase.GetItemProperties().Find(Me.BindingMemberInfo.BindingField, False).GetValue(Me.BindingManagerBase.Current)
        End Function

#End Region

    End Class

End Namespace
