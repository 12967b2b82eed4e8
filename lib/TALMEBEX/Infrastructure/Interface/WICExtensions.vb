Imports System.Runtime.CompilerServices

Namespace Infrastructure.Interface

    ''' <summary>
    ''' Helpers for the short upper-case codes the entities hold (stored codes may be padded with
    ''' blanks, as in "NBF ").
    ''' </summary>
    Public Module WICExtensions

        ''' <summary>
        ''' True when both codes are the same once surrounding blanks are dropped, ignoring case.
        ''' Nothing counts as an empty code.
        ''' </summary>
        <Extension()>
        Public Function IsEqual(ByVal value As String, ByVal other As String) As Boolean
            Return String.Equals(If(value, String.Empty).Trim(), If(other, String.Empty).Trim(), StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' The code in the form it is stored in: without surrounding blanks, upper case.
        ''' </summary>
        <Extension()>
        Public Function AssignCode(ByVal value As String) As String
            If value Is Nothing Then Return Nothing
            Return value.Trim().ToUpperInvariant()
        End Function

    End Module

End Namespace
