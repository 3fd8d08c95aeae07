''' <summary>
''' Contract for objects initialized once from an untyped wizard argument.
''' </summary>
Public Interface IWizard
    Sub InitializeWizard(wizardArgs As Object)
End Interface
