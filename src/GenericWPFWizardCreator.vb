' Creates a WPF window of type T, passes it the wizard arguments, makes the given parent its
' owner, then shows and focuses it.
Imports System.Windows

Friend Class GenericWPFWizardCreator(Of T As {New, Window, IWizard})
    Implements IWizardCreator

    Public Overridable Function CreateNew(wizardArgs As Object, parent As Window) As Object Implements IWizardCreator.CreateNew
        Dim newWiz As New T
        newWiz.InitializeWizard(wizardArgs)
        newWiz.Owner = parent
        newWiz.Show()
        newWiz.Focus()
        Return newWiz
    End Function
End Class
