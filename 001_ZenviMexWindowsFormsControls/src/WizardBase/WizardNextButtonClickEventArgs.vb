Namespace WizardBase
    ''' <summary>
    ''' Arguments of a Next click. NextStepIndex is the step the wizard goes to, the one after the
    ''' current step unless a handler changes it.
    ''' </summary>
    Public Class WizardNextButtonClickEventArgs
        Inherits WizardClickEventArgs

        Public Sub New(ByVal nextStepIndex As Integer)
            Me.NextStepIndex = nextStepIndex
        End Sub

        Public Property NextStepIndex() As Integer
    End Class
End Namespace
