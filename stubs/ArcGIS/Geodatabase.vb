' Stand-in for ArcGIS (ESRI.ArcGIS.Geodatabase): feature classes held in memory, their name objects, and the
' converter that writes a feature class out as a shapefile.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase
    Public Enum esriFeatureType
        esriFTSimple
        esriFTAnnotation
    End Enum

    Public Interface IWorkspace
    End Interface

    Public Interface IWorkspaceName
        Property WorkspaceFactoryProgID() As String
        Property PathName() As String
    End Interface

    Public Interface IDatasetName
        Property Name() As String
        Property WorkspaceName() As IWorkspaceName
    End Interface

    Public Interface IFeatureClassName
    End Interface

    Public Interface IDataset
        ReadOnly Property FullName() As IName
        ReadOnly Property Workspace() As IWorkspace
    End Interface

    Public Interface IFeature
        ReadOnly Property ShapeCopy() As IGeometry
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
    End Interface

    Public Interface IFeatureClass
        ReadOnly Property AliasName() As String
        ReadOnly Property FeatureType() As esriFeatureType
        ReadOnly Property ShapeType() As esriGeometryType
        Function Search(ByVal filter As Object, ByVal recycling As Boolean) As IFeatureCursor
    End Interface

    Public Interface IFeatureWorkspace
        Function OpenFeatureClass(ByVal name As String) As IFeatureClass
    End Interface

    Public Class Feature
        Implements IFeature

        Public Property Shape() As IGeometry
        ''' <summary>The attribute values by field name.</summary>
        Public ReadOnly Property Attributes() As New Dictionary(Of String, Object)

        Public ReadOnly Property ShapeCopy() As IGeometry Implements IFeature.ShapeCopy
            Get
                Return CType(Shape, GeometryBase).Copy()
            End Get
        End Property
    End Class

    ''' <summary>A feature class whose features are held in memory, in the order they were added.</summary>
    Public Class FeatureClass
        Implements IFeatureClass, IDataset

        Private ReadOnly m_name As String
        Private ReadOnly m_shapeType As esriGeometryType
        Private ReadOnly m_featureType As esriFeatureType

        Public Sub New(ByVal name As String, ByVal shapeType As esriGeometryType, ByVal featureType As esriFeatureType)
            m_name = name
            m_shapeType = shapeType
            m_featureType = featureType
        End Sub

        Public ReadOnly Property Features() As New List(Of IFeature)

        Public Property Workspace() As IWorkspace Implements IDataset.Workspace

        Public ReadOnly Property AliasName() As String Implements IFeatureClass.AliasName
            Get
                Return m_name
            End Get
        End Property

        Public ReadOnly Property FeatureType() As esriFeatureType Implements IFeatureClass.FeatureType
            Get
                Return m_featureType
            End Get
        End Property

        Public ReadOnly Property ShapeType() As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Return m_shapeType
            End Get
        End Property

        ''' <summary>
        ''' filter and recycling are ignored: every feature comes back, each call gets its own
        ''' cursor over a copy of the list, and the features are the stored objects themselves; in
        ''' ArcGIS a query filter limits the rows, and recycling reuses one feature object between
        ''' NextFeature calls.
        ''' </summary>
        Public Function Search(ByVal filter As Object, ByVal recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            Return New FeatureCursor(Features)
        End Function

        Public ReadOnly Property FullName() As IName Implements IDataset.FullName
            Get
                ' WorkspaceName is left unset, so Open on this name works only through the held
                ' feature class; an ArcGIS feature class's full name carries its workspace name.
                Return New FeatureClassName With {.Name = m_name, .FeatureClass = Me}
            End Get
        End Property

        Private Class FeatureCursor
            Implements IFeatureCursor

            Private ReadOnly m_features As IEnumerator(Of IFeature)

            Public Sub New(ByVal features As List(Of IFeature))
                m_features = features.ToList().GetEnumerator()
            End Sub

            Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
                Return If(m_features.MoveNext(), m_features.Current, Nothing)
            End Function
        End Class
    End Class

    Public Class FeatureClassName
        Implements IFeatureClassName, IDatasetName, IName

        Friend FeatureClass As IFeatureClass

        Public Property Name() As String Implements IDatasetName.Name
        Public Property WorkspaceName() As IWorkspaceName Implements IDatasetName.WorkspaceName

        ''' <summary>The feature class, opened from its workspace when this name was made from one.</summary>
        Public Function Open() As Object Implements IName.Open
            If FeatureClass Is Nothing Then
                FeatureClass = CType(CType(WorkspaceName, IName).Open(), IFeatureWorkspace).OpenFeatureClass(Name)
            End If
            Return FeatureClass
        End Function
    End Class

    Public Class WorkspaceName
        Implements IWorkspaceName, IName

        Public Property WorkspaceFactoryProgID() As String Implements IWorkspaceName.WorkspaceFactoryProgID
        Public Property PathName() As String Implements IWorkspaceName.PathName

        ''' <summary>A shapefile workspace over the folder (the only kind this stand-in serves).</summary>
        Public Function Open() As Object Implements IName.Open
            ' WorkspaceFactoryProgID is never read, so any name opens as a shapefile folder;
            ' ArcGIS picks the workspace factory by that ProgID.
            Return New DataSourcesFile.ShapefileWorkspace(PathName)
        End Function
    End Class

    Public Class FeatureDataConverter
        ''' <summary>
        ''' Writes the input feature class to the output name's workspace under its name. The query filter, output
        ''' feature dataset, geometry definition and fields are not used here: every feature is written as it is.
        ''' Returns the features that could not be written: none.
        ''' </summary>
        Public Function ConvertFeatureClass(ByVal inputDatasetName As IFeatureClassName, ByVal inputQueryFilter As Object, ByVal outputFDatasetName As Object, ByVal outputFClassName As IFeatureClassName, ByVal outputGeometryDef As Object, ByVal outputFields As Object, ByVal configKey As String, ByVal flushInterval As Integer, ByVal parentHWND As Integer) As Object
            Dim source As IFeatureClass = CType(CType(inputDatasetName, IName).Open(), IFeatureClass)
            Dim target As IDatasetName = CType(outputFClassName, IDatasetName)
            Dim workspace As DataSourcesFile.ShapefileWorkspace = CType(CType(target.WorkspaceName, IName).Open(), DataSourcesFile.ShapefileWorkspace)
            workspace.Write(target.Name, source)
            Return Nothing
        End Function
    End Class
End Namespace
