' Stand-in for ArcGIS (ESRI.ArcGIS.esriSystem): a name object opens the thing it names.
Namespace ESRI.ArcGIS.esriSystem
    Public Interface IName
        Function Open() As Object
    End Interface
End Namespace
