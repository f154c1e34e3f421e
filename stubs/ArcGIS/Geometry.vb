' Stand-in for ArcGIS (ESRI.ArcGIS.Geometry): points, polylines and polygons held in memory, with their parts (the
' paths of a polyline, the rings of a polygon) and the queries the MelreRia command makes of them.
Namespace ESRI.ArcGIS.Geometry
    ''' <summary>
    ''' Members are numbered 0 to 5 in order, without the Multipoint, Envelope and other members
    ''' that ArcObjects places between them, so apart from the first two their integer values differ
    ''' from ArcObjects'.
    ''' </summary>
    Public Enum esriGeometryType
        esriGeometryNull
        esriGeometryPoint
        esriGeometryPolyline
        esriGeometryPolygon
        esriGeometryPath
        esriGeometryRing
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

    Public Interface ICurve
        Inherits IGeometry
        ReadOnly Property IsClosed() As Boolean
    End Interface

    ''' <summary>The parts of a polyline (paths) or of a polygon (rings).</summary>
    Public Interface IGeometryCollection
        ReadOnly Property GeometryCount() As Integer
        ReadOnly Property Geometry(ByVal index As Integer) As IGeometry
        Sub AddGeometry(ByVal inGeometry As IGeometry)
    End Interface

    Public Interface IPolyline
        Inherits ICurve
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

        ''' <summary>
        ''' X, Y and Z start at 0 here; an ArcObjects Point starts empty, with NaN coordinates.
        ''' </summary>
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

    ''' <summary>
    ''' The vertices of a geometry, in order: all its parts one after the other, each part starting at its index in
    ''' starts (points added one by one go to the last part).
    ''' </summary>
    Public MustInherit Class PointCollectionBase
        Inherits GeometryBase
        Implements IPointCollection

        Protected ReadOnly points As New List(Of IPoint)
        Private ReadOnly starts As New List(Of Integer)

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
            If starts.Count = 0 Then
                starts.Add(0)
            End If
            points.Add(New Point(inPoint.X, inPoint.Y) With {.Z = inPoint.Z})
        End Sub

        Protected Function IsRingClosed() As Boolean
            Return points.Count > 2 AndAlso points(0).X = points(points.Count - 1).X AndAlso points(0).Y = points(points.Count - 1).Y
        End Function

        Protected Function CopyInto(Of T As PointCollectionBase)(ByVal target As T) As T
            For Each p As IPoint In points
                target.AddPoint(p)
            Next
            target.starts.Clear()
            target.starts.AddRange(starts)
            Return target
        End Function

        Protected ReadOnly Property PartCount() As Integer
            Get
                Return starts.Count
            End Get
        End Property

        ''' <summary>Adds the points of a part (a path or a ring) as a part of their own.</summary>
        Protected Sub AddPart(ByVal inGeometry As IGeometry)
            Dim part As IPointCollection = CType(inGeometry, IPointCollection)
            starts.Add(points.Count)
            For i As Integer = 0 To part.PointCount - 1
                AddPoint(part.Point(i))
            Next
        End Sub

        ''' <summary>The points of part index copied into target.</summary>
        Protected Function PartInto(Of T As PointCollectionBase)(ByVal index As Integer, ByVal target As T) As T
            Dim last As Integer = If(index + 1 < starts.Count, starts(index + 1), points.Count)
            For i As Integer = starts(index) To last - 1
                target.AddPoint(points(i))
            Next
            Return target
        End Function
    End Class

    ''' <summary>A part of a polyline.</summary>
    Public Class Path
        Inherits PointCollectionBase
        Implements ICurve

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPath
            End Get
        End Property

        Public ReadOnly Property IsClosed() As Boolean Implements ICurve.IsClosed
            Get
                Return IsRingClosed()
            End Get
        End Property

        Friend Overrides Function Copy() As GeometryBase
            Return CopyInto(New Path)
        End Function
    End Class

    ''' <summary>A part of a polygon.</summary>
    Public Class Ring
        Inherits Path

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryRing
            End Get
        End Property

        Friend Overrides Function Copy() As GeometryBase
            Return CopyInto(New Ring)
        End Function
    End Class

    ''' <summary>A geometry of parts of type TPart.</summary>
    Public MustInherit Class PartCollectionBase(Of TPart As {PointCollectionBase, New})
        Inherits PointCollectionBase
        Implements IGeometryCollection

        Public ReadOnly Property GeometryCount() As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return PartCount
            End Get
        End Property

        Public ReadOnly Property Geometry(ByVal index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                ' Each call returns a fresh copy of the part, so editing it leaves the shape
                ' unchanged; ArcObjects hands back the part itself.
                Return PartInto(index, New TPart)
            End Get
        End Property

        Public Sub AddGeometry(ByVal inGeometry As IGeometry) Implements IGeometryCollection.AddGeometry
            AddPart(inGeometry)
        End Sub
    End Class

    Public Class Polyline
        Inherits PartCollectionBase(Of Path)
        Implements IPolyline

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property

        Public ReadOnly Property IsClosed() As Boolean Implements ICurve.IsClosed
            Get
                Return IsRingClosed()
            End Get
        End Property

        ''' <summary>Sets outPoint to the point at that distance along the line (a share of its length when asRatio).</summary>
        Public Sub QueryPoint(ByVal extension As esriSegmentExtension, ByVal distanceAlongCurve As Double, ByVal asRatio As Boolean, ByVal outPoint As IPoint) Implements IPolyline.QueryPoint
            ' Length runs over all vertices as one sequence, so with several paths the gap from
            ' one path's end to the next path's start counts as a segment; ArcObjects measures
            ' along the paths only.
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

    ''' <summary>A polygon of one ring or more.</summary>
    Public Class Polygon
        Inherits PartCollectionBase(Of Ring)
        Implements IPolygon, ITopologicalOperator, IArea

        Public Overrides ReadOnly Property GeometryType() As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property

        ''' <summary>Closes each ring whose last vertex is not its first.</summary>
        Public Sub Simplify() Implements ITopologicalOperator.Simplify
            ' Only ring closure is done here; the ArcObjects Simplify also orients the rings,
            ' removes self-intersections, and drops duplicate vertices and empty rings.
            Dim closed As New Polygon
            For i As Integer = 0 To GeometryCount - 1
                Dim part As Ring = PartInto(i, New Ring)
                If Not part.IsClosed AndAlso part.PointCount > 0 Then
                    part.AddPoint(part.Point(0))
                End If
                closed.AddGeometry(part)
            Next
            points.Clear()
            closed.CopyInto(Me)
        End Sub

        ''' <summary>The rings as the paths of a polyline.</summary>
        Public ReadOnly Property Boundary() As IGeometry Implements ITopologicalOperator.Boundary
            Get
                Return CopyInto(New Polyline)
            End Get
        End Property

        ''' <summary>The centre of the ring's area.</summary>
        Public ReadOnly Property Centroid() As IPoint Implements IArea.Centroid
            Get
                ' All vertices of all rings go through one shoelace sum, which wraps from the last
                ' vertex to the very first; the ArcObjects Centroid is the centre of gravity of
                ' the whole polygon.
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
