' Creates a Windows Forms wizard of type T, passes it the arguments, then shows, raises and
' focuses it; the parent window goes unused.
Imports System.Windows
Imports System.Windows.Forms

Friend Class GenericWindowsFormsCreator(Of T As {New, Form, IWizard})
    Implements IWizardCreator

    Function CreateNew(wizardArgs As Object, parent As Window) As Object Implements IWizardCreator.CreateNew
        Dim newWiz As New T
        newWiz.InitializeWizard(wizardArgs)
        newWiz.Show()
        newWiz.BringToFront()
        newWiz.Focus()
        Return newWiz
    End Function
End Class
