' Declares the handler signature for next-button clicks, receiving a WizardControl sender and
' WizardNextButtonClickEventArgs.
Namespace WizardBase
    Public Delegate Sub WizardNextButtonClickEventHandler(ByVal sender As WizardControl, ByVal args As WizardNextButtonClickEventArgs)
End Namespace
