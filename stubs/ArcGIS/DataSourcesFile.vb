' Stand-in for ArcGIS (ESRI.ArcGIS.DataSourcesFile): a folder of shapefiles as a workspace, read and written through
' NetTopologySuite.IO.Esri.Shapefile; features are loaded into memory when a feature class is opened.
Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Features
Imports NetTopologySuite.IO.Esri
Imports Nts = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.DataSourcesFile
    Public Class ShapefileWorkspaceFactoryClass
        ''' <summary>
        ''' hWnd is never read here; in ArcGIS it is the parent window for any dialog the factory
        ''' opens.
        ''' </summary>
        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace
            Return New ShapefileWorkspace(fileName)
        End Function
    End Class

    ''' <summary>
    ''' The shapefiles of one folder. A dataset name is taken as a path below the folder, so a name that is a whole
    ''' path (as a '/' path is when the folder part came out empty) stands as it is.
    ''' </summary>
    Public Class ShapefileWorkspace
        Implements IWorkspace, IDataset, IFeatureWorkspace

        Private ReadOnly m_path As String

        Public Sub New(ByVal path As String)
            m_path = If(path, "")
        End Sub

        Public ReadOnly Property FullName() As IName Implements IDataset.FullName
            Get
                Return New WorkspaceName With {.PathName = m_path, .WorkspaceFactoryProgID = "esriDataSourcesFile.ShapefileWorkspaceFactory"}
            End Get
        End Property

        Public ReadOnly Property Workspace() As IWorkspace Implements IDataset.Workspace
            Get
                Return Me
            End Get
        End Property

        Private Function ShpPath(ByVal name As String) As String
            Dim file As String = System.IO.Path.Combine(m_path, name)
            Return If(file.EndsWith(".shp", StringComparison.OrdinalIgnoreCase), file, file & ".shp")
        End Function

        Public Function OpenFeatureClass(ByVal name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Dim file As String = ShpPath(name)
            Dim shapeType As esriGeometryType
            Using reader As NetTopologySuite.IO.Esri.Shapefiles.Readers.ShapefileReader = Shapefile.OpenRead(file)
                Select Case reader.ShapeType
                    Case NetTopologySuite.IO.Esri.ShapeType.Point, NetTopologySuite.IO.Esri.ShapeType.PointZM, NetTopologySuite.IO.Esri.ShapeType.PointM
                        shapeType = esriGeometryType.esriGeometryPoint
                    Case NetTopologySuite.IO.Esri.ShapeType.PolyLine, NetTopologySuite.IO.Esri.ShapeType.PolyLineZM, NetTopologySuite.IO.Esri.ShapeType.PolyLineM
                        shapeType = esriGeometryType.esriGeometryPolyline
                    Case NetTopologySuite.IO.Esri.ShapeType.Polygon, NetTopologySuite.IO.Esri.ShapeType.PolygonZM, NetTopologySuite.IO.Esri.ShapeType.PolygonM
                        shapeType = esriGeometryType.esriGeometryPolygon
                    ' Multipoint shapefiles and null shapes both end up as esriGeometryNull here,
                    ' while ArcGIS reports a multipoint feature class as esriGeometryMultipoint, a
                    ' member this enum lacks.
                    Case Else
                        shapeType = esriGeometryType.esriGeometryNull
                End Select
            End Using
            Dim featureClass As New FeatureClass(System.IO.Path.GetFileNameWithoutExtension(file), shapeType, esriFeatureType.esriFTSimple) With {.Workspace = Me}
            ' Every feature is read into memory now, so later changes to the file are not seen; an
            ' ArcGIS feature class reads the file through a cursor on each search.
            For Each source As NetTopologySuite.Features.Feature In Shapefile.ReadAllFeatures(file)
                Dim target As New Geodatabase.Feature With {.Shape = ToShape(source.Geometry)}
                For Each attribute As String In source.Attributes.GetNames()
                    ' Only the .dbf fields are copied; an ArcGIS shapefile feature also has FID
                    ' and Shape fields.
                    target.Attributes(attribute) = source.Attributes(attribute)
                Next
                featureClass.Features.Add(target)
            Next
            Return featureClass
        End Function

        ''' <summary>
        ''' Writes the feature class as the shapefile name (.shp, .shx, .dbf), with placeholder spatial-index files
        ''' (.sbn, .sbx) that hold the shapefile header only; a feature without attributes gets an Id. A shapefile
        ''' of that name that exists already is not replaced: the write fails.
        ''' </summary>
        Friend Sub Write(ByVal name As String, ByVal source As IFeatureClass)
            Dim file As String = ShpPath(name)
            If System.IO.File.Exists(file) Then
                Throw New IOException("The shapefile " & file & " exists already.")
            End If
            Dim features As New List(Of NetTopologySuite.Features.IFeature)
            Dim cursor As IFeatureCursor = source.Search(Nothing, False)
            Dim item As Geodatabase.IFeature = cursor.NextFeature()
            While item IsNot Nothing
                Dim attributes As New AttributesTable
                Dim withAttributes As Geodatabase.Feature = TryCast(item, Geodatabase.Feature)
                If withAttributes IsNot Nothing Then
                    For Each pair As KeyValuePair(Of String, Object) In withAttributes.Attributes
                        attributes.Add(pair.Key, pair.Value)
                    Next
                End If
                If attributes.Count = 0 Then
                    attributes.Add("Id", features.Count + 1)
                End If
                features.Add(New NetTopologySuite.Features.Feature(ToNts(item.ShapeCopy), attributes))
                item = cursor.NextFeature()
            End While
            Using shp As FileStream = System.IO.File.Create(file), shx As FileStream = System.IO.File.Create(System.IO.Path.ChangeExtension(file, ".shx")), dbf As FileStream = System.IO.File.Create(System.IO.Path.ChangeExtension(file, ".dbf"))
                Shapefile.WriteAllFeatures(features, shp, shx, dbf, Nothing, Nothing, Nothing)
            End Using
            Dim header(99) As Byte
            Using shx As FileStream = System.IO.File.OpenRead(System.IO.Path.ChangeExtension(file, ".shx"))
                shx.Read(header, 0, 100)
            End Using
            System.IO.File.WriteAllBytes(System.IO.Path.ChangeExtension(file, ".sbn"), header)
            System.IO.File.WriteAllBytes(System.IO.Path.ChangeExtension(file, ".sbx"), header)
        End Sub

        Private Shared ReadOnly factory As New Nts.GeometryFactory

        Private Shared Function ToShape(ByVal geometry As Nts.Geometry) As IGeometry
            If TypeOf geometry Is Nts.Point Then
                Dim p As Nts.Point = CType(geometry, Nts.Point)
                ' Only points keep Z; lines and polygons below get X and Y alone, whereas ArcGIS
                ' keeps Z on every vertex of a Z-aware shapefile.
                Return New Geometry.Point(p.X, p.Y) With {.Z = If(Double.IsNaN(p.Z), 0, p.Z)}
            End If
            ' Each line, and each polygon's exterior and interior rings, becomes a part of the shape.
            Dim isPolygon As Boolean = TypeOf geometry Is Nts.Polygon OrElse TypeOf geometry Is Nts.MultiPolygon
            Dim parts As New List(Of Nts.Geometry)
            For i As Integer = 0 To geometry.NumGeometries - 1
                If isPolygon Then
                    parts.Add(CType(geometry.GetGeometryN(i), Nts.Polygon).ExteriorRing)
                    parts.AddRange(CType(geometry.GetGeometryN(i), Nts.Polygon).InteriorRings)
                Else
                    parts.Add(geometry.GetGeometryN(i))
                End If
            Next
            Dim shape As IGeometryCollection = If(isPolygon, CType(New Geometry.Polygon, IGeometryCollection), New Geometry.Polyline)
            For Each part As Nts.Geometry In parts
                Dim points As PointCollectionBase = If(isPolygon, New Ring, New Geometry.Path)
                For Each c As Nts.Coordinate In part.Coordinates
                    points.AddPoint(New Geometry.Point(c.X, c.Y))
                Next
                shape.AddGeometry(points)
            Next
            Return CType(shape, IGeometry)
        End Function

        Private Shared Function ToNts(ByVal shape As IGeometry) As Nts.Geometry
            If TypeOf shape Is IPoint Then
                Dim p As IPoint = CType(shape, IPoint)
                Return factory.CreatePoint(New Nts.Coordinate(p.X, p.Y))
            End If
            ' A polygon's ring inside the shell before it is a hole of that shell; any other ring starts a polygon.
            Dim parts As IGeometryCollection = CType(shape, IGeometryCollection)
            Dim lines As New List(Of Nts.LineString)
            Dim shells As New List(Of Nts.LinearRing)
            Dim holes As New List(Of List(Of Nts.LinearRing))
            For part As Integer = 0 To parts.GeometryCount - 1
                Dim points As IPointCollection = CType(parts.Geometry(part), IPointCollection)
                Dim coordinates As New List(Of Nts.Coordinate)
                For i As Integer = 0 To points.PointCount - 1
                    coordinates.Add(New Nts.Coordinate(points.Point(i).X, points.Point(i).Y))
                Next
                If TypeOf shape Is IPolygon Then
                    If Not coordinates(0).Equals2D(coordinates(coordinates.Count - 1)) Then
                        coordinates.Add(coordinates(0).Copy())
                    End If
                    Dim ring As Nts.LinearRing = factory.CreateLinearRing(coordinates.ToArray())
                    ' A ring counts as a hole only by lying inside the latest shell; ArcGIS tells
                    ' exterior from interior rings by their orientation, with exterior rings
                    ' running clockwise.
                    If shells.Count > 0 AndAlso factory.CreatePolygon(shells.Last()).Contains(factory.CreatePolygon(ring)) Then
                        holes.Last().Add(ring)
                    Else
                        shells.Add(ring)
                        holes.Add(New List(Of Nts.LinearRing))
                    End If
                Else
                    lines.Add(factory.CreateLineString(coordinates.ToArray()))
                End If
            Next
            If TypeOf shape Is IPolygon Then
                Dim polygons As Nts.Polygon() = shells.Select(Function(s, k) factory.CreatePolygon(s, holes(k).ToArray())).ToArray()
                Return If(polygons.Length = 1, CType(polygons(0), Nts.Geometry), factory.CreateMultiPolygon(polygons))
            End If
            Return If(lines.Count = 1, CType(lines(0), Nts.Geometry), factory.CreateMultiLineString(lines.ToArray()))
        End Function
    End Class

    ''' <summary>The name of a CAD drawing; drawings are not read by this stand-in.</summary>
    Public Class CadDrawingName
        Implements IDatasetName, IName

        Public Property Name() As String Implements IDatasetName.Name
        Public Property WorkspaceName() As IWorkspaceName Implements IDatasetName.WorkspaceName

        Public Function Open() As Object Implements IName.Open
            Throw New NotSupportedException("CAD drawings are not read by the ArcGIS stand-in.")
        End Function
    End Class
End Namespace
