' Stand-in for ArcGIS (ESRI.ArcGIS.Display): colours, text symbols and the map's screen display.
Namespace ESRI.ArcGIS.Display
    Public Interface IColor
        Property RGB() As Integer
    End Interface

    Public Class RgbColor
        Implements IColor

        Public Property RGB() As Integer Implements IColor.RGB
    End Class

    Public Interface ITextSymbol
        Property Color() As IColor
        Property Size() As Double
        Property Angle() As Double
    End Interface

    Public Class TextSymbol
        Implements ITextSymbol

        Public Property Color() As IColor = New RgbColor Implements ITextSymbol.Color
        Public Property Size() As Double = 10 Implements ITextSymbol.Size
        Public Property Angle() As Double Implements ITextSymbol.Angle
    End Class

    Public Interface IScreenDisplay
        ''' <summary>The handle of the window the map is drawn in.</summary>
        ReadOnly Property hWnd() As Integer
    End Interface
End Namespace
