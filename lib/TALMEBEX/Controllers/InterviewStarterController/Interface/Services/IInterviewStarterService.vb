Imports TALMEBEX.InterviewStarterController.Interface.BusinessEntities

Namespace InterviewStarterController.Interface.Services

    ''' <summary>
    ''' The starter text of an interview section (e.g. "NUTP") for a category ("P", "B", "N",
    ''' "I", "C"); Nothing when none is set up.
    ''' </summary>
    Public Interface IInterviewStarterService
        Function GetInterviewStarter(ByVal participantTypeCd As String, ByVal sectionCd As String) As cInterviewStarter
    End Interface

End Namespace
