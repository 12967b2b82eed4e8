Namespace Infrastructure.Interface.Services

    ''' <summary>
    ''' Translates entities between the services' and the screens' forms; the host registers it.
    ''' </summary>
    Public Interface IEntityTranslatorService
    End Interface

End Namespace
