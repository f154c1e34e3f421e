' Stand-in for ArcGIS (ESRI.ArcGIS.Geometry): points, polylines and polygons held in memory, with the queries the
' MelreRia command makes of them.
Namespace ESRI.ArcGIS.Geometry
    Public Enum esriGeometryType
        esriGeometryNull
        esriGeometryPoint
        esriGeometryPolyline
        esriGeometryPolygon
    End Enum

    Public Enum esriSegmentExtension
        esriNoExtension
    End Enum

    Public Interface IGeometry
        ReadOnly Property GeometryType() As esriGeometryType
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        Property X() As Double
        Property Y() As Double
        Property Z() As Double
    End Interface

    Public Interface IPointCollection
        ReadOnly Property PointCount() As Integer
        ReadOnly Property Point(ByVal index As Integer) As IPoint
        Sub AddPoint(ByVal inPoint As IPoint)
    End Interface

    Public Interface IPolyline
        Inherits IGeometry
        ReadOnly Property IsClosed() As Boolean
        Sub QueryPoint(ByVal extension As esriSegmentExtension, ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint)
    End Interface

    Public Interface IPolygon
        Inherits IGeometry
    End Interface

    Public Interface ITopologicalOperator
        Sub Simplify()
        ReadOnly Property Boundary() As IGeometry
    End Interface

    Public Interface IArea
        ReadOnly Property Centroid() As IPoint
    End Interface

    Public MustInherit Class GeometryBase
        Implements IGeometry

        Public MustOverride ReadOnly Property GeometryType() As esriGeometryType Implements IGeometry.GeometryType

        ''' <summary>An independent copy, as a feature's ShapeCopy hands out.</summary>
        Friend MustOverride Function Copy() As GeometryBase
    End Class

    Public Class Point
        Inherits GeometryBase
        Implements IPoint

        Public Sub New()
        End Sub

        Public Sub New(ByVal x As Double, ByVal y As Double)
            Me.X = x
            Me.Y = y
        End Sub

        Public Property X() As Double Implements IPoint.X
        Public Property Y() As Double Implements IPoint.Y
        Public Property Z() As Double Implements IPoint.Z

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property

        Friend Overrides Function Copy() As GeometryBase
            Return New Point(X, Y) With {.Z = Z}
        End Function
    End Class

    ''' <summary>The vertices of a polyline or of a polygon's ring, in order.</summary>
    Public MustInherit Class PointCollectionBase
        Inherits GeometryBase
        Implements IPointCollection

        Protected ReadOnly points As New List(Of IPoint)

        Public ReadOnly Property PointCount() As Integer Implements IPointCollection.PointCount
            Get
                Return points.Count
            End Get
        End Property

        Public ReadOnly Property Point(ByVal index As Integer) As IPoint Implements IPointCollection.Point
            Get
                Return points(index)
            End Get
        End Property

        Public Sub AddPoint(ByVal inPoint As IPoint) Implements IPointCollection.AddPoint
            points.Add(New Point(inPoint.X, inPoint.Y) With {.Z = inPoint.Z})
        End Sub

        Protected Function IsRingClosed() As Boolean
            Return points.Count > 2 AndAlso points(0).X = points(points.Count - 1).X AndAlso points(0).Y = points(points.Count - 1).Y
        End Function

        Protected Function CopyInto(Of T As PointCollectionBase)(ByVal target As T) As T
            For Each p As IPoint In points
                target.AddPoint(p)
            Next
            Return target
        End Function
    End Class

    Public Class Polyline
        Inherits PointCollectionBase
        Implements IPolyline

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property

        Public ReadOnly Property IsClosed() As Boolean Implements IPolyline.IsClosed
            Get
                Return IsRingClosed()
            End Get
        End Property

        ''' <summary>Sets outPoint to the point at that distance along the line (a share of its length when asRatio).</summary>
        Public Sub QueryPoint(ByVal extension As esriSegmentExtension, ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint) Implements IPolyline.QueryPoint
            Dim length As Double = 0
            For i As Integer = 1 To points.Count - 1
                length += Distance(points(i - 1), points(i))
            Next
            Dim remaining As Double = If(asRatio, distanceAlongCurve * length, distanceAlongCurve)
            remaining = Math.Max(0, Math.Min(length, remaining))
            outPoint.X = points(0).X
            outPoint.Y = points(0).Y
            For i As Integer = 1 To points.Count - 1
                Dim segment As Double = Distance(points(i - 1), points(i))
                If remaining <= segment AndAlso segment > 0 Then
                    outPoint.X = points(i - 1).X + (points(i).X - points(i - 1).X) * remaining / segment
                    outPoint.Y = points(i - 1).Y + (points(i).Y - points(i - 1).Y) * remaining / segment
                    Return
                End If
                remaining -= segment
                outPoint.X = points(i).X
                outPoint.Y = points(i).Y
            Next
        End Sub

        Private Shared Function Distance(ByVal a As IPoint, ByVal b As IPoint) As Double
            Return Math.Sqrt((b.X - a.X) ^ 2 + (b.Y - a.Y) ^ 2)
        End Function

        Friend Overrides Function Copy() As GeometryBase
            Return CopyInto(New Polyline)
        End Function
    End Class

    ''' <summary>A polygon of one ring.</summary>
    Public Class Polygon
        Inherits PointCollectionBase
        Implements IPolygon, ITopologicalOperator, IArea

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property

        ''' <summary>Closes the ring when its last vertex is not its first.</summary>
        Public Sub Simplify() Implements ITopologicalOperator.Simplify
            If points.Count > 0 AndAlso Not IsRingClosed() Then
                AddPoint(points(0))
            End If
        End Sub

        ''' <summary>The ring as a polyline.</summary>
        Public ReadOnly Property Boundary() As IGeometry Implements ITopologicalOperator.Boundary
            Get
                Return CopyInto(New Polyline)
            End Get
        End Property

        ''' <summary>The centre of the ring's area.</summary>
        Public ReadOnly Property Centroid() As IPoint Implements IArea.Centroid
            Get
                Dim area As Double = 0, cx As Double = 0, cy As Double = 0
                Dim n As Integer = points.Count
                For i As Integer = 0 To n - 1
                    Dim a As IPoint = points(i), b As IPoint = points((i + 1) Mod n)
                    Dim cross As Double = a.X * b.Y - b.X * a.Y
                    area += cross
                    cx += (a.X + b.X) * cross
                    cy += (a.Y + b.Y) * cross
                Next
                Return New Point(cx / (3 * area), cy / (3 * area))
            End Get
        End Property

        Friend Overrides Function Copy() As GeometryBase
            Return CopyInto(New Polygon)
        End Function
    End Class
End Namespace
