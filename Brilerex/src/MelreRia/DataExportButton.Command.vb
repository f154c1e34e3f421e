' Opens a data export dialog modally when the command is clicked, giving the dialog the command's
' hook and making the form that holds the map display its owner.
Imports System.Drawing.Bitmap
Imports System.Drawing.Image
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile
Namespace MelreRia
<ComClass(DataExportButton.ClassId, DataExportButton.InterfaceId, DataExportButton.EventsId)> _
Partial Public Class DataExportButton
    Inherits CommBase

    Public Sub New()
        MyBase.New("DataExport.M400")
    End Sub
    Public Overrides Sub OnClick()
        Dim frmDataExport As New DataExportForm(m_pHookHelper.Hook)
        Dim hwnd As New IntPtr(m_pHookHelper.ActiveView.ScreenDisplay.hWnd)
        ' Looks up the control behind the map display's window handle, then its containing form,
        ' so the dialog is owned by that form.
        frmDataExport.Owner = Control.FromHandle(hwnd).FindForm()
        frmDataExport.ShowDialog()
    End Sub
End Class
End Namespace
