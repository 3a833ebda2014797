Imports ZenviMex.WindowsForms.Controls.WizardBase

Public Class WizardTests
    ''' <summary>
    ''' Find with True also searches nested child controls, and the (0) index throws if no control
    ''' has that name, so a renamed button fails the test here.
    ''' </summary>
    Private Shared Sub ClickButton(ByVal wizard As WizardControl, ByVal name As String)
        Send(wizard.Controls.Find(name, True)(0), "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Each step is a bare Panel, so the tests can tell which step is shown purely from its Visible
    ''' property.
    ''' </summary>
    Private Shared Function NewWizard(ByVal steps As Integer) As WizardControl
        Dim wizard As New WizardControl()
        For i As Integer = 1 To steps
            wizard.Steps.Add(New Panel())
        Next
        Return wizard
    End Function

    <Fact>
    Public Sub ButtonsRaiseTheirEventsWithTheWizardAsSender()
        Using wizard As WizardControl = NewWizard(3)
            Dim events As New List(Of String)
            ' Each handler adds " from another" only when the sender is not this wizard, so the
            ' exact list checked at the end proves all four events came from the wizard and that
            ' Next reported index 1 as its target.
            AddHandler wizard.NextButtonClick, Sub(sender, args) events.Add("next to " & args.NextStepIndex & If(sender Is wizard, "", " from another"))
            AddHandler wizard.BackButtonClick, Sub(sender, args) events.Add("back" & If(sender Is wizard, "", " from another"))
            AddHandler wizard.FinishButtonClick, Sub(sender, args) events.Add("finish" & If(sender Is wizard, "", " from another"))
            AddHandler wizard.CancelButtonClick, Sub(sender, args) events.Add("cancel" & If(sender Is wizard, "", " from another"))
            ' Right after construction only the first step is shown.
            Assert.True(wizard.Steps(0).Visible)
            Assert.False(wizard.Steps(1).Visible)
            ClickButton(wizard, "NextButton")
            Assert.Equal(1, wizard.CurrentStepIndex)
            Assert.False(wizard.Steps(0).Visible)
            Assert.True(wizard.Steps(1).Visible)
            ClickButton(wizard, "BackButton")
            Assert.Equal(0, wizard.CurrentStepIndex)
            ClickButton(wizard, "FinishButton")
            ClickButton(wizard, "CancelButton")
            Assert.Equal(New String() {"next to 1", "back", "finish", "cancel"}, events.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub AHandlerCancelsTheMoveOrChoosesTheNextStep()
        Using wizard As WizardControl = NewWizard(3)
            ' The lambda captures this variable, so flipping it later changes the handler's answer
            ' for the second click without registering it again.
            Dim cancel As Boolean = True
            AddHandler wizard.NextButtonClick, Sub(sender, args)
                                                   args.Cancel = cancel
                                                   args.NextStepIndex = 2
                                               End Sub
            AddHandler wizard.BackButtonClick, Sub(sender, args) args.Cancel = True
            ' The handler sets NextStepIndex to 2 but also cancels, so the index must stay 0.
            ClickButton(wizard, "NextButton")
            Assert.Equal(0, wizard.CurrentStepIndex)
            cancel = False
            ' This click is not cancelled, so the wizard follows NextStepIndex and jumps from 0 to
            ' 2, skipping step 1.
            ClickButton(wizard, "NextButton")
            Assert.Equal(2, wizard.CurrentStepIndex)
            Assert.True(wizard.Steps(2).Visible)
            ' The Back handler always cancels, so the wizard stays on step 2.
            ClickButton(wizard, "BackButton")
            Assert.Equal(2, wizard.CurrentStepIndex)
        End Using
    End Sub

    <Fact>
    Public Sub BackAndNextAreEnabledOnlyWhereThereIsAStepToGoTo()
        ' With two steps, index 0 is the first and 1 is the last, so each button's enabled state
        ' flips between them.
        Using wizard As WizardControl = NewWizard(2)
            Dim back As Control = wizard.Controls.Find("BackButton", True)(0)
            Dim nextButton As Control = wizard.Controls.Find("NextButton", True)(0)
            Assert.False(back.Enabled)
            Assert.True(nextButton.Enabled)
            ' Setting the index directly, without a click, must also update both buttons.
            wizard.CurrentStepIndex = 1
            Assert.True(back.Enabled)
            Assert.False(nextButton.Enabled)
        End Using
    End Sub
End Class
