' Contract for a factory creating an untyped object from wizard arguments and an owner Window.
Imports System.Windows

Public Interface IWizardCreator
    Function CreateNew(wizardArgs As Object, parent As Window) As Object
End Interface
