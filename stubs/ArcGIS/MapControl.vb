' Stand-in for ArcGIS (ESRI.ArcGIS.MapControl and ESRI.ArcGIS.Controls): a map control that holds a map and draws
' nothing, and the hook helper that gives a command the map control's active view.
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display

Namespace ESRI.ArcGIS.MapControl
    Public Interface IMapControl2
        ReadOnly Property ActiveView() As IActiveView
    End Interface

    Public Class MapControl
        Inherits UserControl
        Implements IMapControl2, IActiveView, IScreenDisplay

        Private ReadOnly m_map As IMap = New Map

        Public ReadOnly Property ActiveView() As IActiveView Implements IMapControl2.ActiveView
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property FocusMap() As IMap Implements IActiveView.FocusMap
            Get
                Return m_map
            End Get
        End Property

        Public ReadOnly Property ScreenDisplay() As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property hWnd() As Integer Implements IScreenDisplay.hWnd
            Get
                Return Handle.ToInt32()
            End Get
        End Property
    End Class
End Namespace

Namespace ESRI.ArcGIS.Controls
    Public Interface IHookHelper
        Property Hook() As Object
        ReadOnly Property ActiveView() As IActiveView
    End Interface

    Public Class HookHelperClass
        Implements IHookHelper

        Public Property Hook() As Object Implements IHookHelper.Hook

        ''' <summary>The active view of the map control that is the hook.</summary>
        Public ReadOnly Property ActiveView() As IActiveView Implements IHookHelper.ActiveView
            Get
                Return CType(Hook, MapControl.IMapControl2).ActiveView
            End Get
        End Property
    End Class
End Namespace
