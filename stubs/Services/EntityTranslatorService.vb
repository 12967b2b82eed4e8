' Stand-in for the host's entity translator service, which the presenter takes but does not call:
' it has no members.
Imports TALMEBEX.Infrastructure.Interface.Services

''' <summary>
''' The entity translator the presenter's constructor takes.
''' </summary>
Public Class EntityTranslatorService
    Implements IEntityTranslatorService
End Class
