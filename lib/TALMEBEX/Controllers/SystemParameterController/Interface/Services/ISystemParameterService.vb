Imports TALMEBEX.SystemParameterController.Interface.BusinessEntities

Namespace SystemParameterController.Interface.Services

    ''' <summary>
    ''' The system parameters, by name (e.g. "ClinicServices.DTaPTotal").
    ''' </summary>
    Public Interface ISystemParameterService
        Function GetSystemParameter(ByVal parameterName As String) As cSystemParameter
    End Interface

End Namespace
