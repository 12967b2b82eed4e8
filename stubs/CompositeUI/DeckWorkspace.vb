' Replacement of the composite-UI application block, which no registry serves: the Windows Forms
' workspace that shows one smart part at a time, docked over the others in a panel.

Namespace Microsoft.Practices.CompositeUI.WinForms

    ''' <summary>
    ''' A panel that shows smart parts docked to fill it, the last shown in front.
    ''' </summary>
    Public Class DeckWorkspace
        Inherits Panel
        Implements IWorkspace

        ''' <summary>
        ''' Docks the smart part into the panel (a form loses its window frame) and brings it to front.
        ''' </summary>
        Public Overloads Sub Show(ByVal smartPart As Object) Implements IWorkspace.Show
            Dim view As Control = DirectCast(smartPart, Control)
            If Not Me.Controls.Contains(view) Then
                Dim viewForm As Form = TryCast(view, Form)
                If viewForm IsNot Nothing Then
                    viewForm.TopLevel = False
                    viewForm.FormBorderStyle = FormBorderStyle.None
                    AddHandler viewForm.FormClosed, AddressOf Me.OnSmartPartClosed
                End If
                view.Dock = DockStyle.Fill
                Me.Controls.Add(view)
            End If
            view.Show()
            view.BringToFront()
        End Sub

        ''' <summary>
        ''' Takes the smart part out of the panel.
        ''' </summary>
        Public Sub Close(ByVal smartPart As Object) Implements IWorkspace.Close
            Dim view As Control = DirectCast(smartPart, Control)
            If TypeOf view Is Form Then RemoveHandler DirectCast(view, Form).FormClosed, AddressOf Me.OnSmartPartClosed
            Me.Controls.Remove(view)
        End Sub

        ''' <summary>
        ''' A shown form that closes leaves the panel.
        ''' </summary>
        Private Sub OnSmartPartClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
            Me.Close(sender)
        End Sub

    End Class

End Namespace
