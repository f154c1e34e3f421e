Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.MapControl
Imports MelreRia
Imports Xunit

Public Class DataExportTests
    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, named with a GUID in "N" format
    ''' (32 hex digits, no hyphens), so files from one test never show up in another.
    ''' </summary>
    Private ReadOnly m_folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "melreria-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        ' The folder must exist before any export, and it starts empty; the no-feature-layer test
        ' relies on that when it asserts the folder holds no files.
        Directory.CreateDirectory(m_folder)
    End Sub

    ''' <summary>A layer that is not a feature layer.</summary>
    Private Class ImageLayer
        Implements ILayer

        ''' <summary>
        ''' Gives the map a layer that is not a FeatureLayer, so the tests can check that the
        ''' command and the export skip it.
        ''' </summary>
        Public Property Name() As String Implements ILayer.Name
    End Class

    ''' <summary>An element that is not text.</summary>
    Private Class MarkerElement
        Implements IElement

        ''' <summary>
        ''' Gives an annotation an element other than a TextElement, which makes the annotation
        ''' export show its error caption.
        ''' </summary>
        Public Property Geometry() As IGeometry Implements IElement.Geometry
    End Class

    ''' <summary>
    ''' Reads xy as (x, y) pairs in order, so Shape(New Polyline, 0, 0, 10, 0) adds (0,0) and then
    ''' (10,0). An odd count of numbers throws on xy(i + 1).
    ''' </summary>
    Private Shared Function Shape(Of T As PointCollectionBase)(ByVal shapeOf As T, ByVal ParamArray xy As Double()) As T
        For i As Integer = 0 To xy.Length - 1 Step 2
            shapeOf.AddPoint(New ESRI.ArcGIS.Geometry.Point(xy(i), xy(i + 1)))
        Next
        Return shapeOf
    End Function

    ''' <summary>
    ''' Builds a simple feature class with one feature per geometry, in the order given, and wraps
    ''' it in a layer of the same name.
    ''' </summary>
    Private Shared Function Layer(ByVal name As String, ByVal shapeType As esriGeometryType, ByVal ParamArray shapes As IGeometry()) As FeatureLayer
        Dim featureClass As New FeatureClass(name, shapeType, esriFeatureType.esriFTSimple)
        For Each item As IGeometry In shapes
            featureClass.Features.Add(New Feature With {.Shape = item})
        Next
        Return New FeatureLayer With {.Name = name, .FeatureClass = featureClass}
    End Function

    ''' <summary>
    ''' Layers are added in argument order, so the first argument is the map's first layer.
    ''' </summary>
    Private Shared Function MapWith(ByVal ParamArray layers As ILayer()) As MapControl
        Dim map As New MapControl
        For Each item As ILayer In layers
            map.ActiveView.FocusMap.AddLayer(item)
        Next
        Return map
    End Function

    ''' <summary>Exports the map's first layer through the dialog to fileName; returns the captions of the messages shown.</summary>
    Private Shared Function Export(ByVal map As MapControl, ByVal dxf As Boolean, ByVal fileName As String) As List(Of String)
        ' The form is shown modeless. The driver's timer answers the save dialog and message boxes
        ' that open while PerformClick runs, and it records their captions.
        Using form As New DataExportForm(map), driver As New DialogDriver(fileName)
            form.Show()
            ' Find searches all child controls and takes the first match. It throws if the control
            ' name is absent.
            CType(form.Controls.Find(If(dxf, "rdDXF", "rdSHP"), True)(0), RadioButton).Checked = True
            CType(form.Controls.Find("bntOK", True)(0), Button).PerformClick()
            Return driver.Captions
        End Using
    End Function

    ''' <summary>The (group code, value) pairs of a DXF file, trimmed.</summary>
    Private Shared Function Pairs(ByVal dxfFile As String) As List(Of KeyValuePair(Of String, String))
        ' A DXF file alternates a group-code line with a value line. Trimming removes the padding
        ' around codes, so "  0" compares equal to "0".
        Dim lines As String() = File.ReadAllLines(dxfFile).Select(Function(l) l.Trim()).ToArray()
        Dim result As New List(Of KeyValuePair(Of String, String))
        ' Stepping by two up to Length - 2 pairs line i with line i + 1. A trailing odd line is
        ' dropped.
        For i As Integer = 0 To lines.Length - 2 Step 2
            result.Add(New KeyValuePair(Of String, String)(lines(i), lines(i + 1)))
        Next
        Return result
    End Function

    Private Shared Function Values(ByVal pairs As List(Of KeyValuePair(Of String, String)), ByVal code As String) As String()
        ' Returns every value of one group code in file order. The tests use it to read entity
        ' types (0), vertex counts (90) and X/Y coordinates (10/20).
        Return pairs.Where(Function(p) p.Key = code).Select(Function(p) p.Value).ToArray()
    End Function

    <Fact>
    Public Sub CommandListsOnlyTheFeatureLayersOfTheFocusMap()
        Dim map As MapControl = MapWith(Layer("roads", esriGeometryType.esriGeometryPolyline), New ImageLayer With {.Name = "image"}, Layer("wells", esriGeometryType.esriGeometryPoint))
        Dim listed As String() = Nothing
        Using host As New Form, timer As New Timer With {.Interval = 100}
            host.Controls.Add(map)
            host.Show()
            ' This timer handler runs on the UI thread, so it can only fire while OnClick is
            ' pumping messages for the dialog. It reads the combo box and closes the dialog before
            ' OnClick returns.
            AddHandler timer.Tick, Sub()
                                       For Each dialog As DataExportForm In Application.OpenForms.OfType(Of DataExportForm)().ToList()
                                           listed = CType(dialog.Controls.Find("cmbLayer", True)(0), ComboBox).Items.Cast(Of String)().ToArray()
                                           dialog.Close()
                                       Next
                                   End Sub
            timer.Start()
            Dim command As New DataExportButton
            command.OnCreate(map)
            command.OnClick()
        End Using
        ' The image layer is left out, and the two feature layers keep their map order.
        Assert.Equal({"roads", "wells"}, listed)
    End Sub

    <Fact>
    Public Sub ShpExportWritesAShapefileOfTheLayerFeatures()
        Dim map As MapControl = MapWith(Layer("roads", esriGeometryType.esriGeometryPolyline, Shape(New Polyline, 0, 0, 10, 0, 10, 10), Shape(New Polyline, 0, 5, 8, 5)))
        Dim target As String = IO.Path.Combine(m_folder, "roads_out.shp")

        ' A successful export shows exactly one message box, with this caption.
        Assert.Equal({"信息提示"}, Export(map, False, target))

        Dim written = NetTopologySuite.IO.Esri.Shapefile.ReadAllFeatures(target)
        Assert.Equal(2, written.Length)
        ' Each polyline is read back as a one-part multilinestring with its vertices unchanged.
        Assert.Equal("MULTILINESTRING ((0 0, 10 0, 10 10))", written(0).Geometry.AsText())
        Assert.Equal("MULTILINESTRING ((0 5, 8 5))", written(1).Geometry.AsText())
    End Sub

    <Fact>
    Public Sub DxfExportWritesPolylinePolygonAndPointEntitiesAndRemovesTheTemporaryShapefile()
        Dim cases As New Dictionary(Of String, FeatureLayer) From {
            {"line", Layer("line", esriGeometryType.esriGeometryPolyline, Shape(New Polyline, 0, 0, 10, 0, 10, 10), Shape(New Polyline, 0, 5, 8, 5))},
            {"area", Layer("area", esriGeometryType.esriGeometryPolygon, Shape(New Polygon, 1, 1, 4, 1, 4, 4, 1, 4), Shape(New Polygon, 5, 5, 8, 5, 8, 8, 5, 8))},
            {"well", Layer("well", esriGeometryType.esriGeometryPoint, New ESRI.ArcGIS.Geometry.Point(2, 3), New ESRI.ArcGIS.Geometry.Point(7, 5))}}
        For Each item As KeyValuePair(Of String, FeatureLayer) In cases
            Dim baseName As String = IO.Path.Combine(m_folder, item.Key)
            ' The DXF is written to the file chosen in the dialog, and the layer name is the same
            ' path without its extension.
            Assert.Equal({"信息提示"}, Export(MapWith(item.Value), True, baseName & ".dxf"))
            ' The export goes through a shapefile at the same base name. These checks require
            ' every part of that shapefile to be deleted afterwards.
            For Each extension As String In {".shp", ".shx", ".dbf", ".sbn", ".sbx"}
                Assert.False(File.Exists(baseName & extension), baseName & extension)
            Next
            Dim dxf = Pairs(baseName & ".dxf")
            Dim entity As String = If(item.Key = "well", "POINT", "LWPOLYLINE")
            Assert.Equal({"SECTION", entity, entity, "ENDSEC", "EOF"}, Values(dxf, "0"))
            Assert.Equal({"ENTITIES"}, Values(dxf, "2"))
            Assert.All(Values(dxf, "8"), Sub(layerName) Assert.Equal(baseName, layerName))
        Next

        Dim line = Pairs(IO.Path.Combine(m_folder, "line.dxf"))
        ' The line layer has two open polylines: 3 and 2 vertices, with flag 0. The X values
        ' 0,10,10 | 0,8 and the Y values 0,0,10 | 5,5 match the input.
        Assert.Equal({"3", "2"}, Values(line, "90"))
        Assert.Equal({"0", "0"}, Values(line, "70"))
        Assert.Equal({"0", "10", "10", "0", "8"}, Values(line, "10"))
        Assert.Equal({"0", "0", "10", "5", "5"}, Values(line, "20"))

        Dim area = Pairs(IO.Path.Combine(m_folder, "area.dxf"))
        ' Each 4-point polygon comes back as 5 vertices with the first repeated, closed flag 1,
        ' and in reverse order. For example, (1,1),(4,1),(4,4),(1,4) becomes
        ' (1,1),(1,4),(4,4),(4,1),(1,1).
        Assert.Equal({"5", "5"}, Values(area, "90"))
        Assert.Equal({"1", "1"}, Values(area, "70"))
        Assert.Equal({"1", "1", "4", "4", "1", "5", "5", "8", "8", "5"}, Values(area, "10"))
        Assert.Equal({"1", "4", "4", "1", "1", "5", "8", "8", "5", "5"}, Values(area, "20"))

        Dim well = Pairs(IO.Path.Combine(m_folder, "well.dxf"))
        Assert.Equal({"2", "7"}, Values(well, "10"))
        Assert.Equal({"3", "5"}, Values(well, "20"))
    End Sub

    <Fact>
    Public Sub DxfExportWritesEachPartOfALineOrPolygonAsAnEntityOfItsOwn()
        Dim lines As New Polyline
        lines.AddGeometry(Shape(New ESRI.ArcGIS.Geometry.Path, 0, 0, 5, 0))
        lines.AddGeometry(Shape(New ESRI.ArcGIS.Geometry.Path, 0, 5, 5, 5, 5, 9))
        Dim withHole As New Polygon
        withHole.AddGeometry(Shape(New Ring, 0, 0, 0, 10, 10, 10, 10, 0, 0, 0))
        withHole.AddGeometry(Shape(New Ring, 2, 2, 4, 2, 4, 4, 2, 4, 2, 2))

        Export(MapWith(Layer("paths", esriGeometryType.esriGeometryPolyline, lines)), True, IO.Path.Combine(m_folder, "paths.dxf"))
        Dim line = Pairs(IO.Path.Combine(m_folder, "paths.dxf"))
        Assert.Equal({"SECTION", "LWPOLYLINE", "LWPOLYLINE", "ENDSEC", "EOF"}, Values(line, "0"))
        ' The two paths of one polyline become two entities, of 2 and 3 vertices.
        Assert.Equal({"2", "3"}, Values(line, "90"))
        Assert.Equal({"0", "5", "0", "5", "5"}, Values(line, "10"))
        Assert.Equal({"0", "0", "5", "5", "9"}, Values(line, "20"))

        Export(MapWith(Layer("rings", esriGeometryType.esriGeometryPolygon, withHole)), True, IO.Path.Combine(m_folder, "rings.dxf"))
        Dim area = Pairs(IO.Path.Combine(m_folder, "rings.dxf"))
        Assert.Equal({"SECTION", "LWPOLYLINE", "LWPOLYLINE", "ENDSEC", "EOF"}, Values(area, "0"))
        Assert.Equal({"5", "5"}, Values(area, "90"))
        Assert.Equal({"1", "1"}, Values(area, "70"))
        ' The outer ring, already given as (0,0),(0,10),(10,10),(10,0), keeps its order. The hole
        ' (2,2),(4,2),(4,4),(2,4) also keeps its order, so reversal depends on the ring.
        Assert.Equal({"0", "0", "10", "10", "0", "2", "4", "4", "2", "2"}, Values(area, "10"))
        Assert.Equal({"0", "10", "10", "0", "0", "2", "2", "4", "4", "2"}, Values(area, "20"))
    End Sub

    <Fact>
    Public Sub NoFeatureLayerExportsNothingAndAFailedConversionLeavesTheDrawingClosed()
        ' A map without a feature layer shows no message and writes no file.
        Assert.Empty(Export(MapWith(New ImageLayer With {.Name = "image"}), True, IO.Path.Combine(m_folder, "none.dxf")))
        Assert.Empty(Directory.GetFiles(m_folder))

        Dim baseName As String = IO.Path.Combine(m_folder, "roads")
        Dim map As MapControl = MapWith(Layer("roads", esriGeometryType.esriGeometryPolyline, Shape(New Polyline, 0, 0, 10, 0)))
        ' An empty .shp at the temporary shapefile's path makes the conversion throw an
        ' IOException.
        File.WriteAllText(baseName & ".shp", "")
        Assert.ThrowsAny(Of IOException)(Function() Export(map, True, baseName & ".dxf"))
        File.Delete(baseName & ".shp")
        File.Delete(baseName & ".dxf")
        ' This export can only succeed if the failed one released the drawing file.
        Assert.Equal({"信息提示"}, Export(map, True, baseName & ".dxf"))
        Assert.Equal({"SECTION", "LWPOLYLINE", "ENDSEC", "EOF"}, Values(Pairs(baseName & ".dxf"), "0"))
    End Sub

    <Fact>
    Public Sub AnnotationExportWritesATextEntityForEachAnnotation()
        Dim labels As New FeatureClass("labels", esriGeometryType.esriGeometryPolygon, esriFeatureType.esriFTAnnotation)
        Dim anchors As IGeometry() = {New ESRI.ArcGIS.Geometry.Point(3, 4), Shape(New Polygon, 0, 0, 4, 0, 4, 2, 0, 2), Shape(New Polyline, 0, 0, 6, 0)}
        For i As Integer = 0 To anchors.Length - 1
            ' The color value packs red 255 in the low byte and blue 64 in the high byte
            ' (4227327). The DXF true color (group 420) swaps them, giving 255*65536 + 128*256 +
            ' 64 = 16744512.
            Dim symbol As New TextSymbol With {.Size = 12, .Angle = 30 * i, .Color = New RgbColor With {.RGB = 255 + 128 * 256 + 64 * 65536}}
            labels.Features.Add(New AnnotationFeature With {.Annotation = New TextElement With {.Geometry = anchors(i), .Text = "Label " & i, .Symbol = symbol}})
        Next
        Dim baseName As String = IO.Path.Combine(m_folder, "labels")

        Export(MapWith(New FeatureLayer With {.Name = "labels", .FeatureClass = labels}), True, baseName & ".dxf")

        Dim dxf = Pairs(baseName & ".dxf")
        Assert.Equal({"SECTION", "TEXT", "TEXT", "TEXT", "ENDSEC", "EOF"}, Values(dxf, "0"))
        Assert.Equal({"Label 0", "Label 1", "Label 2"}, Values(dxf, "1"))
        ' Text anchors are the point itself (3,4), the polygon's envelope center (2,1), and the
        ' polyline midpoint (3,0).
        Assert.Equal({"3", "2", "3"}, Values(dxf, "10"))
        Assert.Equal({"4", "1", "0"}, Values(dxf, "20"))
        ' Symbol size 12 is written as height 1.2. The angles 0, 30 and 60 are written unchanged.
        ' No color index (group 62) is written, only the true color.
        Assert.Equal({"1.2", "1.2", "1.2"}, Values(dxf, "40"))
        Assert.Equal({"0", "30", "60"}, Values(dxf, "50"))
        Assert.Equal({"16744512", "16744512", "16744512"}, Values(dxf, "420"))
        Assert.Empty(Values(dxf, "62"))

        labels.Features.Add(New AnnotationFeature With {.Annotation = New MarkerElement With {.Geometry = New ESRI.ArcGIS.Geometry.Point(1, 1)}})
        ' Once the layer holds a non-text annotation, the export shows only the error caption.
        Assert.Equal({"错误提示"}, Export(MapWith(New FeatureLayer With {.Name = "labels", .FeatureClass = labels}), True, baseName & "2.dxf"))
    End Sub
End Class
