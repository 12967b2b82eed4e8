Namespace Infrastructure.Interface.Constants

    ''' <summary>
    ''' The names of the work-item event topics that the shell fires and the screens subscribe to.
    ''' </summary>
    Public NotInheritable Class EventTopicNames

        Private Sub New()
        End Sub

        ''' <summary>The menu node that opens the nutrition interview screen.</summary>
        Public Const NutritionInterview As String = "nodeClinicServicesAssessmentNutritionInterview"
        ''' <summary>The shell's Save action.</summary>
        Public Const Save As String = "Save"
        ''' <summary>The shell's Close action.</summary>
        Public Const Close As String = "Close"
        ''' <summary>The family was read again from the clinic database.</summary>
        Public Const FamilyRefreshed As String = "FamilyRefreshed"
        ''' <summary>The header shows, or stops showing, over-age and deceased participants.</summary>
        Public Const ShowOverAgeAndDeceased As String = "ShowOverAgeAndDeceased"
        ''' <summary>A screen changed data that the family alerts are built from.</summary>
        Public Const FamilyAlertsUpdated As String = "FamilyAlertsUpdated"

    End Class

End Namespace
