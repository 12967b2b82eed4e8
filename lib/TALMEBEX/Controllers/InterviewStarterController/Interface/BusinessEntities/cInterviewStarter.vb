Namespace InterviewStarterController.Interface.BusinessEntities

    ''' <summary>
    ''' The starter text IInterviewStarterService returns for a category and interview section.
    ''' </summary>
    Public Class cInterviewStarter
        Public Property StarterText As String
    End Class

End Namespace
