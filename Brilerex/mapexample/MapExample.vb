Imports System.IO
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.MapControl

''' <summary>
''' Example host of the layer-export command: MapExample SHAPEFILE... opens a window standing for the map, puts
''' each shapefile on the map control as a feature layer, then creates the command and clicks it.
''' </summary>
Module MapExample
    <STAThread()>
    Sub Main(ByVal args As String())
        Dim window As New Form With {.Text = "Map", .ClientSize = New Size(640, 480)}
        Dim mapControl As New MapControl With {.Dock = DockStyle.Fill}
        window.Controls.Add(mapControl)

        Dim factory As New ShapefileWorkspaceFactoryClass
        For Each shapefile As String In args
            Dim workspace As IFeatureWorkspace = factory.OpenFromFile(Path.GetDirectoryName(Path.GetFullPath(shapefile)), 0)
            Dim layer As New FeatureLayer
            layer.FeatureClass = workspace.OpenFeatureClass(Path.GetFileNameWithoutExtension(shapefile))
            layer.Name = layer.FeatureClass.AliasName
            mapControl.ActiveView.FocusMap.AddLayer(layer)
        Next

        Dim command As New MelreRia.DataExportButton
        AddHandler window.Shown, Sub()
                                     command.OnCreate(mapControl)
                                     command.OnClick()
                                     window.Close()
                                 End Sub
        Application.Run(window)
    End Sub
End Module
