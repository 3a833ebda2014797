Namespace WizardBase
    ''' <summary>
    ''' Arguments of a wizard button click. A handler that sets Cancel keeps the wizard on its
    ''' current step.
    ''' </summary>
    Public Class WizardClickEventArgs
        Inherits System.ComponentModel.CancelEventArgs
    End Class
End Namespace
