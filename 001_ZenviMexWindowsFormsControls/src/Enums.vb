''' <summary>
''' Enumerations of appearance and layout options: text scroll direction, scale coloring mode, bevel
''' border style, drawable shape, and placement of slider elements.
''' </summary>
Public Enum TextScrollStyle
    RightToLeft
    LeftToRight
    Reverse
End Enum

Public Enum ScaleColorMode
    SingleColor
    Sections
End Enum

Public Enum BevelStyle
    None
    Flat
    ''' <summary>
    ''' Square brackets are needed because Single and Double are Visual Basic keywords.
    ''' </summary>
    [Single]
    [Double]
    Raised
    Lowered
    DoubleRaised
    DoubleLowered
    FrameRaised
    FrameLowered
End Enum

''' <summary>
''' Design-time property grids edit ShapeKinds values through ShapeEditor rather than the default
''' enum drop-down.
''' </summary>
<System.ComponentModel.Editor(GetType(ShapeEditor), GetType(System.Drawing.Design.UITypeEditor))>
Public Enum ShapeKinds
    Rectangle
    RoundedRectangle
    Ellipse
    Diamond
    UpArrow
    DownArrow
    LeftArrow
    RightArrow
    UpRectArrow
    DownRectArrow
    LeftRectArrow
    RightRectArrow
    UpTriangle
    DownTriangle
    LeftTriangle
    RightTriangle
    Octagon
    Parallelogram
    ''' <summary>
    ''' None is listed last, so its implicit value is 18, not 0.
    ''' </summary>
    None
End Enum

Public Enum SliderElementsPosition
    None
    TopLeft
    BottomRight
    Both
    Internal
End Enum
