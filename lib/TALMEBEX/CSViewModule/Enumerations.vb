Namespace CSViewModule

    ''' <summary>
    ''' Values the clinic-services screens hand to the shell.
    ''' </summary>
    Public NotInheritable Class Enumerations

        Private Sub New()
        End Sub

        ''' <summary>
        ''' What changed in the family, for the shell to rebuild its family alerts from.
        ''' </summary>
        Public Enum FamilyAlertUpdateData
            ''' <summary>The current interview's breastfeeding data.</summary>
            InterviewBfCurrentEntity
        End Enum

    End Class

End Namespace
