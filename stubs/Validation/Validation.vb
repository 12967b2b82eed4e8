' Replacement of Microsoft.Practices.EnterpriseLibrary.Validation (the validation application
' block), which no registry serves: only the members the product calls.
Imports System.Reflection

Namespace Microsoft.Practices.EnterpriseLibrary.Validation

    ''' <summary>
    ''' One broken rule.
    ''' </summary>
    Public Class ValidationResult
        Public Sub New(ByVal message As String)
            Me.Message = message
        End Sub

        Public ReadOnly Property Message As String
    End Class

    ''' <summary>
    ''' The broken rules of one validation.
    ''' </summary>
    Public Class ValidationResults
        Implements IEnumerable(Of ValidationResult)

        Private ReadOnly _results As New List(Of ValidationResult)

        Public Sub AddResult(ByVal result As ValidationResult)
            _results.Add(result)
        End Sub

        Public ReadOnly Property IsValid As Boolean
            Get
                Return _results.Count = 0
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of ValidationResult) Implements IEnumerable(Of ValidationResult).GetEnumerator
            Return _results.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _results.GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' Marks a type whose methods marked SelfValidation check it.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class, Inherited:=True)>
    Public NotInheritable Class HasSelfValidationAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Marks a method Sub(results As ValidationResults) that adds the rules the object breaks.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class SelfValidationAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Runs the validators declared on the target's type.
    ''' </summary>
    Public NotInheritable Class Validation

        Private Sub New()
        End Sub

        Public Shared Function Validate(Of T)(ByVal target As T) As ValidationResults
            Dim results As New ValidationResults()
            If target Is Nothing Then Return results
            Dim type As Type = target.GetType()
            If type.GetCustomAttributes(GetType(HasSelfValidationAttribute), True).Length = 0 Then Return results
            For Each method As MethodInfo In type.GetMethods(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
                If method.GetCustomAttributes(GetType(SelfValidationAttribute), True).Length > 0 Then
                    method.Invoke(target, New Object() {results})
                End If
            Next
            Return results
        End Function

    End Class

End Namespace
