Imports System.Windows

''' <summary>
''' Maps wizard IDs to creators. IDs use the default string comparer, so they are case-sensitive.
''' </summary>
Public Module WizardFactory
    Private creators As New Dictionary(Of String, IWizardCreator)

    ''' <summary>
    ''' Sets the function used to create a new wizard.
    ''' </summary>
    ''' <param name="resourceName">The name of the wizard as you provide it to the CreateWizard method</param>
    ''' <param name="creator">A Wizard-Creator object used to create the associated wizard.</param>
    Public Sub InitializeCreator(resourceName As String, creator As IWizardCreator)
        ' Registering a name that already exists replaces its creator instead of throwing.
        creators.Item(resourceName) = creator
    End Sub

    Public Function HasWizard(id As String) As Boolean
        Return creators.ContainsKey(id)
    End Function

    ''' <summary>
    ''' Creates an instance of the wizard.  Requires an associated Wizard-Creating method.  See <see cref="InitializeCreator"/>
    ''' </summary>
    ''' <param name="id">The name of the wizard being created (And initialized via an InitializeCreator call).</param>
    ''' <param name="wizardArgs">Custom arguments that get passed to the InitializeWizard method of your new wizard.</param>
    ''' <param name="parentWindow">The window that the wizard is being launched from (Not used in the base command).</param>
    ''' <returns>An object, which is the wizard created.  If using an unrecognized wizard ID, returns Nothing.</returns>
    Public Function CreateWizard(id As String, wizardArgs As Object, parentWindow As Window) As Object
        ' An unknown ID gives Nothing rather than an exception, so callers must check the result.
        If (Not HasWizard(id)) Then Return Nothing
        Return creators.Item(id).CreateNew(wizardArgs, parentWindow)
    End Function
End Module
