' Stand-in for the host's system parameter service, which reads the parameters from the clinic
' database server (not to be had here): they are looked up by name in data\parameters.xml.
Imports TALMEBEX.SystemParameterController.Interface.BusinessEntities
Imports TALMEBEX.SystemParameterController.Interface.Services

''' <summary>
''' The system parameters, each a Parameter element with its Name and a CharacterValue or an
''' IntegerValue.
''' </summary>
Public Class SystemParameterService
    Implements ISystemParameterService

    Private ReadOnly _parameters As XElement

    Public Sub New(ByVal parameterFile As String)
        Me._parameters = XElement.Load(parameterFile)
    End Sub

    ''' <summary>
    ''' The parameter of that name; Nothing when there is none.
    ''' </summary>
    Public Function GetSystemParameter(ByVal parameterName As String) As cSystemParameter Implements ISystemParameterService.GetSystemParameter
        Dim found As XElement = Me._parameters.<Parameter>.FirstOrDefault(Function(p As XElement) p.@Name = parameterName)
        If found Is Nothing Then Return Nothing
        Return New cSystemParameter With {
            .CharacterValue = found.@CharacterValue,
            .IntegerValue = CType(found.Attribute("IntegerValue"), Integer?)}
    End Function

End Class
