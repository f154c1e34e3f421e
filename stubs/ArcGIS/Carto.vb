' Stand-in for ArcGIS (ESRI.ArcGIS.Carto): layers, the map that holds them, and annotation features.
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto
    Public Interface ILayer
        Property Name() As String
    End Interface

    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass() As IFeatureClass
    End Interface

    Public Class FeatureLayer
        Implements IFeatureLayer

        Public Property Name() As String Implements ILayer.Name
        Public Property FeatureClass() As IFeatureClass Implements IFeatureLayer.FeatureClass
    End Class

    Public Interface IMap
        ReadOnly Property LayerCount() As Integer
        ReadOnly Property Layer(ByVal index As Integer) As ILayer
        Sub AddLayer(ByVal layer As ILayer)
    End Interface

    ''' <summary>The layers of a map, in the order they were added.</summary>
    Public Class Map
        Implements IMap

        Private ReadOnly m_layers As New List(Of ILayer)

        Public ReadOnly Property LayerCount() As Integer Implements IMap.LayerCount
            Get
                Return m_layers.Count
            End Get
        End Property

        Public ReadOnly Property Layer(ByVal index As Integer) As ILayer Implements IMap.Layer
            Get
                Return m_layers(index)
            End Get
        End Property

        Public Sub AddLayer(ByVal layer As ILayer) Implements IMap.AddLayer
            ' This stub appends each new layer at the end of the list, so index 0 stays the first
            ' layer added; ArcGIS puts a newly added layer at the top of the map instead, at index
            ' 0.
            m_layers.Add(layer)
        End Sub
    End Class

    Public Interface IActiveView
        ReadOnly Property FocusMap() As IMap
        ReadOnly Property ScreenDisplay() As IScreenDisplay
    End Interface

    Public Interface IElement
        Property Geometry() As IGeometry
    End Interface

    Public Interface ITextElement
        Property Text() As String
        Property Symbol() As ITextSymbol
    End Interface

    Public Class TextElement
        Implements IElement, ITextElement

        Public Property Geometry() As IGeometry Implements IElement.Geometry
        Public Property Text() As String Implements ITextElement.Text
        Public Property Symbol() As ITextSymbol = New TextSymbol Implements ITextElement.Symbol
    End Class

    Public Interface IAnnotationFeature
        Property Annotation() As IElement
    End Interface

    ''' <summary>A feature of an annotation class: its shape is its element's geometry.</summary>
    Public Class AnnotationFeature
        Inherits Geodatabase.Feature
        Implements IAnnotationFeature

        Private m_annotation As IElement

        Public Property Annotation() As IElement Implements IAnnotationFeature.Annotation
            Get
                Return m_annotation
            End Get
            Set(ByVal value As IElement)
                m_annotation = value
                Shape = value.Geometry
            End Set
        End Property
    End Class
End Namespace
