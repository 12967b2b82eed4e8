Namespace Infrastructure.Interface

    ''' <summary>
    ''' Event data with one value. NewData carries a text answer back to the raiser.
    ''' </summary>
    Public Class EventArgs(Of T)
        Inherits System.EventArgs

        Public Sub New(ByVal data As T)
            Me.Data = data
        End Sub

        Public Property Data As T
        Public Property NewData As String
    End Class

    ''' <summary>
    ''' Event data with three values; a handler may change them to answer the raiser.
    ''' </summary>
    Public Class EventArgs(Of T1, T2, T3)
        Inherits System.EventArgs

        Public Sub New(ByVal first As T1, ByVal second As T2, ByVal third As T3)
            Me.First = first
            Me.Second = second
            Me.Third = third
        End Sub

        Public Property First As T1
        Public Property Second As T2
        Public Property Third As T3
    End Class

    ''' <summary>
    ''' Event data with four values; a handler may change them to answer the raiser.
    ''' </summary>
    Public Class EventArgs(Of T1, T2, T3, T4)
        Inherits EventArgs(Of T1, T2, T3)

        Public Sub New(ByVal first As T1, ByVal second As T2, ByVal third As T3, ByVal fourth As T4)
            MyBase.New(first, second, third)
            Me.Fourth = fourth
        End Sub

        Public Property Fourth As T4
    End Class

End Namespace
