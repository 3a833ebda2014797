' Declares the handler signature for wizard click events, whose sender is typed as WizardControl.
Namespace WizardBase
    Public Delegate Sub WizardClickEventHandler(ByVal sender As WizardControl, ByVal args As WizardClickEventArgs)
End Namespace
