Imports System.ComponentModel

Namespace WizardBase
    ''' <summary>
    ''' Shows one of its Steps at a time above a row of Back, Next, Finish and Cancel buttons. Each
    ''' button raises its event with the wizard as sender. Back then goes to the step before, and
    ''' Next to the step that its arguments name, unless a handler cancels the move.
    ''' </summary>
    <ToolboxItem(True), ToolboxItemFilter("System.Windows.Forms"), DefaultEvent("NextButtonClick")> _
    Public Class WizardControl
        Inherits UserControl

        Private WithEvents stepsPanel As New Panel()
        Private WithEvents backButton As New VistaButton()
        Private WithEvents nextButton As New VistaButton()
        Private WithEvents finishButton As New VistaButton()
        Private WithEvents cancelButton As New VistaButton()
        Private _CurrentStepIndex As Integer = 0

        Public Event BackButtonClick As WizardClickEventHandler
        Public Event NextButtonClick As WizardNextButtonClickEventHandler
        Public Event FinishButtonClick As WizardClickEventHandler
        Public Event CancelButtonClick As WizardClickEventHandler

        Public Sub New()
            backButton.Name = "BackButton"
            backButton.Text = "< &Back"
            nextButton.Name = "NextButton"
            nextButton.Text = "&Next >"
            finishButton.Name = "FinishButton"
            finishButton.Text = "&Finish"
            cancelButton.Name = "CancelButton"
            cancelButton.Text = "Cancel"
            Dim buttonPanel As New Panel()
            buttonPanel.Dock = DockStyle.Bottom
            buttonPanel.Height = 48
            buttonPanel.Padding = New Padding(6)
            ' Docking runs from the last control added, so Cancel ends up rightmost.
            For Each c As Control In New Control() {backButton, nextButton, New BreakerPanel(), finishButton, New BreakerPanel(), cancelButton}
                c.Dock = DockStyle.Right
                buttonPanel.Controls.Add(c)
            Next
            stepsPanel.Dock = DockStyle.Fill
            Controls.Add(stepsPanel)
            Controls.Add(buttonPanel)
            Size = New Size(480, 320)
            ShowStep()
        End Sub

        ''' <summary>
        ''' The steps in order. A control added here fills the area above the buttons.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property Steps() As Control.ControlCollection
            Get
                Return stepsPanel.Controls
            End Get
        End Property

        ''' <summary>
        ''' The index in Steps of the step that is shown.
        ''' </summary>
        <DefaultValue(0)> _
        Public Property CurrentStepIndex() As Integer
            Get
                Return _CurrentStepIndex
            End Get
            Set(ByVal value As Integer)
                _CurrentStepIndex = value
                ShowStep()
            End Set
        End Property

        ''' <summary>
        ''' Shows the current step alone; Back needs a step before it and Next one after it.
        ''' </summary>
        Private Sub ShowStep()
            For i As Integer = 0 To Steps.Count - 1
                Steps(i).Visible = (i = _CurrentStepIndex)
            Next
            backButton.Enabled = _CurrentStepIndex > 0
            nextButton.Enabled = _CurrentStepIndex < Steps.Count - 1
        End Sub

        Private Sub stepsPanel_ControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs) Handles stepsPanel.ControlAdded
            e.Control.Dock = DockStyle.Fill
            ShowStep()
        End Sub

        Private Sub backButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles backButton.Click
            Dim args As New WizardClickEventArgs()
            RaiseEvent BackButtonClick(Me, args)
            If Not args.Cancel Then CurrentStepIndex -= 1
        End Sub

        Private Sub nextButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles nextButton.Click
            Dim args As New WizardNextButtonClickEventArgs(_CurrentStepIndex + 1)
            RaiseEvent NextButtonClick(Me, args)
            If Not args.Cancel Then CurrentStepIndex = args.NextStepIndex
        End Sub

        Private Sub finishButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles finishButton.Click
            RaiseEvent FinishButtonClick(Me, New WizardClickEventArgs())
        End Sub

        Private Sub cancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cancelButton.Click
            RaiseEvent CancelButtonClick(Me, New WizardClickEventArgs())
        End Sub
    End Class
End Namespace
