' Replacement of the composite-UI application block, which no registry serves: the attributes that
' mark what a work item injects, the module entry point and the workspace contract.

Namespace Microsoft.Practices.CompositeUI

    ''' <summary>
    ''' Marks a constructor parameter or property that gets a service of its type from the building
    ''' work item or its parents (a WorkItem gets the work item itself); a missing one is an error.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Parameter Or AttributeTargets.Property)>
    Public NotInheritable Class ServiceDependencyAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' A module's entry point; the shell builds it in the root work item and calls Load.
    ''' </summary>
    Public Class ModuleInit

        Public Overridable Sub Load()
        End Sub

    End Class

    ''' <summary>
    ''' A place that shows smart parts.
    ''' </summary>
    Public Interface IWorkspace
        Sub Show(ByVal smartPart As Object)
        Sub Close(ByVal smartPart As Object)
    End Interface

End Namespace

Namespace Microsoft.Practices.CompositeUI.SmartParts

    ''' <summary>
    ''' Marks a view class as a smart part.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class SmartPartAttribute
        Inherits Attribute
    End Class

End Namespace

Namespace Microsoft.Practices.ObjectBuilder

    ''' <summary>
    ''' Marks a property that gets a newly built instance of its type, kept in the same work item.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class CreateNewAttribute
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Marks the constructor a work item builds the class with.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Constructor)>
    Public NotInheritable Class InjectionConstructorAttribute
        Inherits Attribute
    End Class

End Namespace
