Imports ESRI.ArcGIS.Carto

Namespace CommMod
    ''' <summary>
    ''' The layers of a map, in the map's order.
    ''' </summary>
    Public Class CMapLayers
        ''' <summary>
        ''' Only the map is kept, so LayerCount and Layer read it on each call and show layers added
        ''' or removed after construction.
        ''' </summary>
        Private ReadOnly m_pMap As IMap

        Public Sub New(ByVal pMap As IMap)
            m_pMap = pMap
        End Sub

        Public ReadOnly Property LayerCount() As Integer
            Get
                Return m_pMap.LayerCount
            End Get
        End Property

        ''' <summary>
        ''' The index goes to the map unchecked.
        ''' </summary>
        Public ReadOnly Property Layer(ByVal index As Integer) As ILayer
            Get
                Return m_pMap.Layer(index)
            End Get
        End Property
    End Class
End Namespace
