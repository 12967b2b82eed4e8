Namespace ProgramParticipationController.Interface.BusinessEntities

    ''' <summary>
    ''' A program type; NutritionIn marks the nutrition programs, Status "A" the active ones.
    ''' </summary>
    Public Class cProgramType
        Public Property ID As Guid
        Public Property Name As String
        Public Property Status As String
        Public Property NutritionIn As Boolean
    End Class

End Namespace
