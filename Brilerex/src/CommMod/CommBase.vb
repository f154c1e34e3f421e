Imports ESRI.ArcGIS.Controls

''' <summary>
''' Base of the map commands: keeps the command's name and, once the host calls OnCreate with its map control,
''' a hook helper over that control.
''' </summary>
Public MustInherit Class CommBase
    Protected m_pHookHelper As IHookHelper
    Private ReadOnly m_strName As String

    Public Sub New(ByVal strName As String)
        m_strName = strName
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return m_strName
        End Get
    End Property

    ''' <summary>Called by the host with the control the command works on.</summary>
    Public Overridable Sub OnCreate(ByVal hook As Object)
        m_pHookHelper = New HookHelperClass
        m_pHookHelper.Hook = hook
    End Sub

    Public MustOverride Sub OnClick()
End Class
