' A label that draws its text on the left, vertically centred, followed by a one-pixel rule from
' just past the text to the right edge at half height. The text colour comes from ButtonForeColor
' for either the disabled or the default push-button state. AutoSize is pinned to False, so the
' size set in the constructor holds.
Imports System.ComponentModel
Imports ZenviMex.WindowsForms.Controls.VistaColors

Public Class HeaderLine
    Inherits Label

    Public Sub New()
        MyBase.New()
        Width = 200 'By default
        ' The height is the font height plus 10 pixels of room around the vertically centred text.
        Height = CInt(Font.GetHeight + 10)

        SetStyle(ControlStyles.SupportsTransparentBackColor Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)
        ' Turning Opaque off lets the transparent back colour show the parent through.
        SetStyle(ControlStyles.Opaque, False)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If Not Enabled Then
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ButtonForeColor( _
                                  VisualStyles.PushButtonState.Disabled), TextFormatFlags.VerticalCenter)
        Else
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ButtonForeColor( _
                                  VisualStyles.PushButtonState.Default), TextFormatFlags.VerticalCenter)
        End If

        Dim renderedTextSize As SizeF = e.Graphics.MeasureString(Text, _
        Font, New PointF(1, 1), StringFormat.GenericDefault)

        Using linePen As New Pen(LineColor, 1)
            ' The rule starts 3 pixels after the width measured by MeasureString.
            Dim left As Integer = CInt(renderedTextSize.Width + 3)
            e.Graphics.DrawLine(linePen, left, CInt(ClientRectangle.Height / 2), _
            ClientRectangle.Width, CInt(ClientRectangle.Height / 2))
        End Using
    End Sub

    <DefaultValue(GetType(Boolean), "False")> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <[ReadOnly](False)> _
    <Browsable(False)> _
    Public Overrides Property AutoSize() As Boolean
        Get
            Return False
        End Get
        Set(ByVal Value As Boolean)
            ' Nada
        End Set
    End Property

End Class
