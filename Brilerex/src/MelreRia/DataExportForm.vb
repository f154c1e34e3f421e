' Exports one feature layer of the map to a shapefile or to a DXF drawing. The load handler fills
' the combo box with the alias names of the map's feature layers and stores the layers in a
' collection in the same order, so the OK handler can map the selected index back to a layer.
' Shapefile export copies the class with the geodatabase feature data converter. DXF export writes
' annotation classes directly as TEXT entities; any other class is first converted to a temporary
' shapefile beside the chosen file, read back as LWPOLYLINE and POINT entities, and then deleted.
' WriteHead and WriteText write each entity as lines that alternate a DXF group code and its
' value.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry

Namespace MelreRia
    Public Class DataExportForm
        '成员变量区
        Private m_pMapCtl As ESRI.ArcGIS.MapControl.IMapControl2 '影像图件控件
        ''' <summary>
        ''' Feature layers in the same order as the items of cmbLayer. The collection is 1-based, so
        ''' combo item i is collection item i + 1; filled by the load handler and read by the OK
        ''' handler.
        ''' </summary>
        Private m_pColl As Collection

        '影像初始化
        Public Sub New(ByVal pMapCtl As ESRI.ArcGIS.MapControl.IMapControl2)
            '函数声明区


            '调用默认初始化
            Call Me.InitializeComponent()
            '设置当前地图控件
            Me.m_pMapCtl = pMapCtl
        End Sub

        ''' <summary>
        ''' Fills cmbLayer and m_pColl together, one entry per feature layer, so both lists stay the
        ''' same length and order; layers of other kinds are skipped in both.
        ''' </summary>
        Private Sub DataExportForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            '过程声明区
            Dim pLayers As CommMod.CMapLayers
            Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim pLayer As ESRI.ArcGIS.Carto.ILayer

            Dim indx As Integer

            '函数初始化
            pLayers = New CommMod.CMapLayers(Me.m_pMapCtl.ActiveView.FocusMap)
            ' A fresh collection on each load keeps it in step with the combo items added below.
            m_pColl = New Collection()

            '初始化图层
            For indx = 0 To pLayers.LayerCount - 1
                pLayer = pLayers.Layer(indx)
                ' Only feature layers are listed, because the export needs a feature class behind
                ' the layer.
                If TypeOf pLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then
                    pFeatureLayer = CType(pLayer, ESRI.ArcGIS.Carto.IFeatureLayer)
                    m_pColl.Add(pFeatureLayer)
                    pFeatureClass = pFeatureLayer.FeatureClass
                    ' The alias name is what the user sees; the layer is found again by position,
                    ' not by this text.
                    Me.cmbLayer.Items.Add(pFeatureClass.AliasName)
                End If
            Next

            ' After the loop indx equals LayerCount, so this is true only when the map has layers
            ' and at least one of them is a feature layer.
            If indx > 0 AndAlso Me.cmbLayer.Items.Count > 0 Then
                Me.cmbLayer.SelectedIndex = 0
            End If
        End Sub

        ''' <summary>
        ''' Closes the form and then releases its resources.
        ''' </summary>
        Private Sub bntCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntCancel.Click
            Me.Close()
            Me.Dispose()
        End Sub

        ''' <summary>
        ''' Asks for an output file and exports the selected layer's feature class according to the
        ''' checked radio button: 1 for shapefile, 2 for DXF, 3 for grid. The wait cursor is set
        ''' once a file is chosen and reset on each exit path.
        ''' </summary>
        Private Sub bntOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bntOK.Click
            Dim pDataSet As ESRI.ArcGIS.Geodatabase.IDataset
            Dim pFeatureClassName As ESRI.ArcGIS.Geodatabase.IFeatureClassName
            Dim pTmpFeatureClassName As ESRI.ArcGIS.Geodatabase.IFeatureClassName
            Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
            Dim pSaveFileDlg As New System.Windows.Forms.SaveFileDialog
            Dim pCurentFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            Dim pDatasetName As ESRI.ArcGIS.Geodatabase.IDatasetName
            Dim pWSNM As ESRI.ArcGIS.Geodatabase.IWorkspaceName

            Dim strBaseName As String
            Dim strTempFile As String
            Dim strArry() As String

            Dim ptype As Short
            '函数初始化

            '获取当前feature dataset
            ' With no feature layer in the map nothing is selected and there is nothing to export.
            If Me.cmbLayer.SelectedIndex < 0 Then Exit Sub
            ' Combo index 0 maps to collection item 1, because m_pColl is 1-based and was filled
            ' in the same order as the combo items.
            pCurentFeatClass = CType(m_pColl.Item(Me.cmbLayer.SelectedIndex + 1), ESRI.ArcGIS.Carto.IFeatureLayer).FeatureClass
            pDataSet = CType(pCurentFeatClass, ESRI.ArcGIS.Geodatabase.IDataset)
            ' The full name of the source class is the input of the converter calls below.
            pFeatureClassName = CType(pDataSet.FullName, ESRI.ArcGIS.Geodatabase.IFeatureClassName)
            pWorkspace = pDataSet.Workspace

            '获取输出文件路路径
            With pSaveFileDlg
                .RestoreDirectory = True
                .Title = "数据导出"

                ' ptype records which export runs after the dialog; with none of the three buttons
                ' checked it stays 0 and the Select Case below runs no branch.
                If rdSHP.Checked = True Then
                    .Filter = "Expression(*.shp) |*.shp"
                    ptype = 1
                ElseIf rdDXF.Checked = True Then
                    .Filter = "Expression(*.dxf) |*.dxf"
                    ptype = 2
                ElseIf rdGRD.Checked = True Then
                    ptype = 3
                End If
            End With

            ' Nothing is exported when the dialog is cancelled, and the cursor is left unchanged.
            If pSaveFileDlg.ShowDialog = DialogResult.OK Then
                Me.Cursor = Cursors.WaitCursor
                strTempFile = pSaveFileDlg.FileName
                pSaveFileDlg.CheckPathExists = True
                pSaveFileDlg.CheckFileExists = True
                If Not strTempFile = "" Then
                    ' The chosen file is split into a folder and a base name. For example,
                    ' "C:\out\roads.dxf" gives strBaseName = "roads" and strTempFile = "C:\out\".
                    ' Everything after the first dot is dropped, so "a.b.dxf" gives "a".
                    strArry = Split(strTempFile, "\")
                    ' Taking element 0 of the split keeps only the text before the first dot of
                    ' the file name.
                    strBaseName = Split(strArry(UBound(strArry)), ".")(0)
                    ' GetDirect rejoins every element but the last, so strTempFile ends with a
                    ' backslash and can be joined directly to the base name.
                    strTempFile = GetDirect(strArry)

                    '根据图层类型进行输出分析，SHP,DXF,GRD

                    Select Case ptype
                        Case 1 '如果输出为SHP图件
                            Dim pWorkspaceFactory As New ShapefileWorkspaceFactoryClass
                            Dim pWorkspaceOut As ESRI.ArcGIS.Geodatabase.IWorkspace
                            ' The chosen folder is opened as a shapefile workspace; the output
                            ' class is created in it under the base name.
                            pWorkspaceOut = pWorkspaceFactory.OpenFromFile(strTempFile, Me.Handle.ToInt32)
                            pDataSet = CType(pWorkspaceOut, ESRI.ArcGIS.Geodatabase.IDataset)
                            ' The workspace's full name is needed to build the name of a class
                            ' that does not exist yet.
                            pWSNM = pDataSet.FullName
                            pTmpFeatureClassName = New FeatureClassName
                            pDatasetName = pTmpFeatureClassName
                            pDatasetName.Name = strBaseName
                            ' The new name points at the output folder, so the converter writes
                            ' strBaseName.shp there.
                            pDatasetName.WorkspaceName = pWSNM

                            Dim pFeatureCon As New FeatureDataConverter
                            ' Converts every feature with no query filter and no output feature
                            ' dataset; empty geometry and field definitions make the converter
                            ' take them from the input, and features are flushed every 100 rows.
                            pFeatureCon.ConvertFeatureClass(pFeatureClassName, Nothing, Nothing, pTmpFeatureClassName, Nothing, Nothing, "", 100, 0)

                            MsgBox("转换完成！请到所确定的目录查看结果。", MsgBoxStyle.OkOnly, "信息提示")
                        Case 2 '如果输出为DXF图件
                            Dim pPolyline As ESRI.ArcGIS.Geometry.IPolyline
                            ' Declarations for the DXF branch; pPointColl keeps its value from one
                            ' feature to the next inside the loop below.
                            Dim lngFreeFile As Integer
                            Dim pFreeFileArray() As Integer
                            Dim lngIndex As Long
                            Dim pPoint As ESRI.ArcGIS.Geometry.IPoint
                            Dim pPointColl As ESRI.ArcGIS.Geometry.IPointCollection
                            Dim pParts As ESRI.ArcGIS.Geometry.IGeometryCollection
                            Dim lngPart As Integer
                            Dim pCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor

                            ReDim pFreeFileArray(0)
                            ' FreeFile returns the next unused file number; it is kept in an array
                            ' so that each FileClose call below can pass it.
                            lngFreeFile = FreeFile()
                            pFreeFileArray(0) = lngFreeFile

                            ' Output mode creates the drawing, or empties an existing one, before
                            ' anything is converted.
                            FileOpen(lngFreeFile, strTempFile & strBaseName & ".dxf", OpenMode.Output)

                            Try
                                '注记图层直接以.dxf格式输出
                                If pCurentFeatClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                                    '开始输入标识符
                                    PrintLine(lngFreeFile, 0)
                                    ' Group 0 with SECTION and group 2 with ENTITIES open the
                                    ' entities section; only this section is written, with no
                                    ' header or tables.
                                    PrintLine(lngFreeFile, "SECTION")
                                    PrintLine(lngFreeFile, 2)
                                    PrintLine(lngFreeFile, "ENTITIES")

                                    Dim pAnnoFeature As ESRI.ArcGIS.Carto.IAnnotationFeature
                                    Dim pTextElement As ESRI.ArcGIS.Carto.ITextElement

                                    ' A non-recycling cursor over all features, since no query
                                    ' filter is given.
                                    pCursor = pCurentFeatClass.Search(Nothing, False)
                                    pAnnoFeature = pCursor.NextFeature
                                    While Not pAnnoFeature Is Nothing
                                        ' Each annotation is expected to be a text element; any
                                        ' other element type makes this cast throw and the Catch
                                        ' below handles it.
                                        pTextElement = CType(pAnnoFeature.Annotation, ESRI.ArcGIS.Carto.ITextElement)

                                        ' Writes one TEXT entity on the layer named after the
                                        ' output file.
                                        WriteText(lngFreeFile, pTextElement, strBaseName)

                                        pAnnoFeature = pCursor.NextFeature
                                    End While

                                    '结束标识符
                                    PrintLine(lngFreeFile, 0)
                                    ' ENDSEC closes the entities section and EOF ends the file.
                                    PrintLine(lngFreeFile, "ENDSEC")
                                    PrintLine(lngFreeFile, 0)
                                    PrintLine(lngFreeFile, "EOF")
                                    FileClose(pFreeFileArray)

                                    Me.Cursor = Cursors.Default
                                    If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)
                                    ' Annotation export ends here; the shapefile conversion below
                                    ' runs only for other feature types.
                                    Exit Sub
                                End If
                            Catch pEx As Exception
                                ' On an error while writing annotation, the file is closed, the
                                ' search cursor released and the error shown; the method returns
                                ' with whatever was already written.
                                FileClose(pFreeFileArray)
                                ' pCursor is still Nothing when the error came before the search,
                                ' hence the extra check.
                                If Not pCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pCursor)

                                Me.Cursor = Cursors.Default
                                MsgBox(pEx.Message, MsgBoxStyle.OkOnly, "错误提示")
                                Exit Sub
                            End Try

                            ' The temporary shapefile is written to the same folder and with the
                            ' same base name as the drawing.
                            Dim pWorkspaceFactory As New ShapefileWorkspaceFactoryClass
                            Dim pWorkspaceOut As ESRI.ArcGIS.Geodatabase.IWorkspace
                            pWorkspaceOut = pWorkspaceFactory.OpenFromFile(strTempFile, Me.Handle.ToInt32)
                            pDataSet = CType(pWorkspaceOut, ESRI.ArcGIS.Geodatabase.IDataset)
                            pWSNM = pDataSet.FullName
                            pTmpFeatureClassName = New FeatureClassName
                            pDatasetName = pTmpFeatureClassName
                            pDatasetName.Name = strBaseName
                            pDatasetName.WorkspaceName = pWSNM

                            Dim pFeatureCon As New FeatureDataConverter
                            Try
                                ' Same conversion as the shapefile branch; its result is read back
                                ' below and removed afterwards.
                                pFeatureCon.ConvertFeatureClass(pFeatureClassName, Nothing, Nothing, pTmpFeatureClassName, Nothing, Nothing, "", 100, 0)
                            Catch
                                ' The drawing file is closed before the error goes on to the caller.
                                FileClose(pFreeFileArray)
                                Me.Cursor = Cursors.Default
                                ' The original exception is re-thrown unchanged out of the click
                                ' handler.
                                Throw
                            End Try

                            Dim pWsf As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
                            Dim pFeaCls As ESRI.ArcGIS.Geodatabase.IFeatureClass
                            Dim pFeaCursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor
                            Dim pFeature As ESRI.ArcGIS.Geodatabase.IFeature

                            pWsf = CType(pWorkspaceOut, ESRI.ArcGIS.Geodatabase.IFeatureWorkspace)
                            ' The shapefile workspace opens the class by file name, so the
                            ' extension is part of the name.
                            pFeaCls = pWsf.OpenFeatureClass(strBaseName & ".shp")
                            ' Reads every converted feature in turn; each one becomes one or more
                            ' DXF entities.
                            pFeaCursor = pFeaCls.Search(Nothing, False)
                            pFeature = pFeaCursor.NextFeature
                            Try
                                '开始输入标识符
                                PrintLine(lngFreeFile, 0)
                                PrintLine(lngFreeFile, "SECTION")
                                PrintLine(lngFreeFile, 2)
                                PrintLine(lngFreeFile, "ENTITIES")
                                While Not pFeature Is Nothing
                                    '得到几何要素
                                    If pFeaCls.ShapeType = esriGeometryType.esriGeometryPolyline Then
                                        pPolyline = CType(pFeature.ShapeCopy, ESRI.ArcGIS.Geometry.IPolyline)
                                        pPointColl = CType(pPolyline, ESRI.ArcGIS.Geometry.IPointCollection)
                                    ElseIf pFeaCls.ShapeType = esriGeometryType.esriGeometryPolygon Then
                                        Dim pPolygon As ESRI.ArcGIS.Geometry.IPolygon
                                        Dim pTopoGeo As ESRI.ArcGIS.Geometry.ITopologicalOperator
                                        Dim pFeatureBd As ESRI.ArcGIS.Geometry.IGeometry
                                        pPolygon = pFeature.ShapeCopy
                                        pTopoGeo = pPolygon
                                        ' Simplify makes the rings of the polygon valid before
                                        ' Boundary turns them into a polyline with one path per
                                        ' ring.
                                        pTopoGeo.Simplify()
                                        pFeatureBd = pTopoGeo.Boundary
                                        pPolyline = CType(pFeatureBd, ESRI.ArcGIS.Geometry.IPolyline)
                                        pPointColl = CType(pPolyline, ESRI.ArcGIS.Geometry.IPointCollection)
                                    End If

                                    '输出头数据
                                    If Not pPointColl Is Nothing Then
                                        ' Each part (a path of the line, a ring of the polygon
                                        ' boundary) is an entity of its own, so separate parts are
                                        ' not joined.
                                        pParts = CType(pPolyline, ESRI.ArcGIS.Geometry.IGeometryCollection)
                                        ' For a ring of a square the part holds 5 points, the
                                        ' first repeated at the end, so 5 vertex pairs follow a
                                        ' header with count 5 and the closed flag set.
                                        For lngPart = 0 To pParts.GeometryCount - 1
                                            pPointColl = CType(pParts.Geometry(lngPart), ESRI.ArcGIS.Geometry.IPointCollection)
                                            ' The part is passed twice, as a curve for its closed
                                            ' test and as a point collection for its vertex count.
                                            Call WriteHead(lngFreeFile, CType(pPointColl, ESRI.ArcGIS.Geometry.ICurve), strBaseName, pPointColl)
                                            '输出线信息
                                            For lngIndex = 0 To pPointColl.PointCount - 1
                                                pPoint = pPointColl.Point(lngIndex)
                                                ' Group 10 carries the X and group 20 the Y of each
                                                ' vertex; the count written by WriteHead must match
                                                ' the number of pairs written here.
                                                PrintLine(lngFreeFile, 10)
                                                PrintLine(lngFreeFile, pPoint.X)
                                                PrintLine(lngFreeFile, 20)
                                                PrintLine(lngFreeFile, pPoint.Y)
                                            Next
                                        Next
                                    End If
                                    ' Point features become POINT entities with X, Y and Z in
                                    ' groups 10, 20 and 30.
                                    If pFeature.ShapeCopy.GeometryType = esriGeometryType.esriGeometryPoint Then
                                        pPoint = pFeature.ShapeCopy
                                        If Not pPoint Is Nothing Then
                                            '输出点信息
                                            PrintLine(lngFreeFile, 0)
                                            PrintLine(lngFreeFile, "POINT")
                                            ' Groups 5 and 330 are written as fixed values for
                                            ' every entity, the same as in WriteHead and
                                            ' WriteText.
                                            PrintLine(lngFreeFile, 5)
                                            PrintLine(lngFreeFile, "2B")
                                            PrintLine(lngFreeFile, 330)
                                            PrintLine(lngFreeFile, "1F")
                                            PrintLine(lngFreeFile, 100)
                                            PrintLine(lngFreeFile, "AcDbEntity")
                                            PrintLine(lngFreeFile, 8)
                                            PrintLine(lngFreeFile, strBaseName)
                                            PrintLine(lngFreeFile, 100)
                                            PrintLine(lngFreeFile, "AcDbPoint")
                                            PrintLine(lngFreeFile, 10)
                                            PrintLine(lngFreeFile, pPoint.X)
                                            PrintLine(lngFreeFile, 20)
                                            PrintLine(lngFreeFile, pPoint.Y)
                                            PrintLine(lngFreeFile, 30)
                                            PrintLine(lngFreeFile, pPoint.Z)
                                        End If
                                    End If

                                    ' The cursor returns Nothing after the last feature, which
                                    ' ends the loop.
                                    pFeature = pFeaCursor.NextFeature
                                End While
                            Catch ex As Exception
                                ' The file is closed, the temporary shapefile removed and the error
                                ' shown; the drawing is not finished.
                                FileClose(pFreeFileArray)
                                ' References to the shapefile's objects are released and a
                                ' collection is forced, so that its COM objects can be freed
                                ' before DeleteTemFile removes its files.
                                If System.Runtime.InteropServices.Marshal.IsComObject(pFeaCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFeaCursor)
                                pFeaCls = Nothing
                                pFeaCursor = Nothing
                                pFeature = Nothing
                                pTmpFeatureClassName = Nothing
                                pDatasetName = Nothing
                                GC.Collect()
                                DeleteTemFile(strTempFile, strBaseName)
                                Me.Cursor = Cursors.Default
                                MsgBox(ex.Message, MsgBoxStyle.OkOnly, "错误提示")
                                Exit Sub
                            End Try

                            '结束标识符
                            PrintLine(lngFreeFile, 0)
                            ' The closing groups are written only when every feature was written
                            ' without error.
                            PrintLine(lngFreeFile, "ENDSEC")
                            PrintLine(lngFreeFile, 0)
                            PrintLine(lngFreeFile, "EOF")
                            FileClose(pFreeFileArray)

                            ' Same release steps as in the error path, so the temporary shapefile
                            ' can be deleted below.
                            If System.Runtime.InteropServices.Marshal.IsComObject(pFeaCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pFeaCursor)
                            pFeaCls = Nothing
                            pFeaCursor = Nothing
                            pFeature = Nothing
                            pTmpFeatureClassName = Nothing
                            pDatasetName = Nothing

                            GC.Collect()

                            '删除生成的shp文件
                            DeleteTemFile(strTempFile, strBaseName)

                            ' Reached only when the DXF is complete and the temporary files are
                            ' gone.
                            MsgBox("转换完成！请到所确定的目录查看结果。", MsgBoxStyle.OkOnly, "信息提示")
                        Case 3 '如果输出为GRD图件

                    End Select
                End If
                ' Resets the cursor for the shapefile export and for an empty path.
                Me.Cursor = Cursors.Default
            End If
        End Sub

        '根据路径分解获取文件的目录
        Private Function GetDirect(ByVal strArry() As String) As String
            Dim lngIndex As Integer
            Dim strDirct As String
            For lngIndex = 0 To UBound(strArry) - 1
                strDirct = strDirct & strArry(lngIndex) & "\"
            Next lngIndex
            GetDirect = strDirct
        End Function

        ''' <summary>
        ''' Builds, without opening anything, the name of a CAD drawing: a workspace name for the
        ''' CAD workspace factory at the given folder, with a CAD drawing name for the file inside
        ''' it. On an exception the error text is shown and the function returns Nothing.
        ''' </summary>
        Private Function GetCadDataset(ByVal strCadWorkspacePath As String, ByVal strCadFileName As String) As ESRI.ArcGIS.esriSystem.IName
            Dim pWorkspaceName As ESRI.ArcGIS.Geodatabase.IWorkspaceName
            Try
                pWorkspaceName = New WorkspaceName
                pWorkspaceName.WorkspaceFactoryProgID = "esriDataSourcesFile.CadWorkspaceFactory"
                pWorkspaceName.PathName = strCadWorkspacePath

                Dim pCadDatasetName As ESRI.ArcGIS.Geodatabase.IDatasetName = New CadDrawingName
                pCadDatasetName.Name = strCadFileName
                pCadDatasetName.WorkspaceName = pWorkspaceName

                GetCadDataset = CType(pCadDatasetName, ESRI.ArcGIS.esriSystem.IName)
            Catch ex As Exception
                MsgBox(ex.ToString)
                Exit Try
            End Try
        End Function

        ''' <summary>
        ''' Returns only a workspace name object for the CAD workspace factory at the given folder;
        ''' nothing is opened or checked on disk.
        ''' </summary>
        Private Function GetCadWorkSpaceName(ByVal strCadWorkspacePath As String) As ESRI.ArcGIS.Geodatabase.IWorkspaceName
            Dim pWorkspaceName As ESRI.ArcGIS.Geodatabase.IWorkspaceName

            pWorkspaceName = New WorkspaceName
            pWorkspaceName.WorkspaceFactoryProgID = "esriDataSourcesFile.CadWorkspaceFactory"
            pWorkspaceName.PathName = strCadWorkspacePath
            GetCadWorkSpaceName = pWorkspaceName

        End Function

        '输出头文件
        Private Sub WriteHead(ByVal pFreeFile As Integer, ByVal pGeometry As ESRI.ArcGIS.Geometry.ICurve, ByVal strShapeName As String, ByVal pPointColl As ESRI.ArcGIS.Geometry.IPointCollection)
            '输入基本信息
            PrintLine(pFreeFile, 0)
            PrintLine(pFreeFile, "LWPOLYLINE")
            PrintLine(pFreeFile, 5)
            PrintLine(pFreeFile, "2B")
            PrintLine(pFreeFile, 330)
            PrintLine(pFreeFile, "1F")
            PrintLine(pFreeFile, 100)
            PrintLine(pFreeFile, "AcDbEntity")
            PrintLine(pFreeFile, 8)                 '图层名称
            PrintLine(pFreeFile, strShapeName)
            PrintLine(pFreeFile, 100)
            PrintLine(pFreeFile, "AcDbPolyline")
            PrintLine(pFreeFile, 90)
            PrintLine(pFreeFile, pPointColl.PointCount) '输出点个数
            PrintLine(pFreeFile, 70)
            '是否闭合
            If pGeometry.IsClosed = True Then
                PrintLine(pFreeFile, 1)
            Else
                PrintLine(pFreeFile, 0)
            End If
            PrintLine(pFreeFile, 43)
            PrintLine(pFreeFile, 0.0)

        End Sub

        ''' <summary>
        ''' Writes one TEXT entity for an annotation element. The insertion point is the centroid of
        ''' a polygon, the point itself, or, for any other geometry, the halfway point along a
        ''' polyline; text height, rotation and colour come from the text symbol.
        ''' </summary>
        Private Sub WriteText(ByVal pFreeFile As Integer, ByVal pTextEle As ESRI.ArcGIS.Carto.ITextElement, ByVal strShapeName As String)
            '函数声明
            Dim pElement As ESRI.ArcGIS.Carto.IElement
            Dim pArea As ESRI.ArcGIS.Geometry.IArea
            Dim pPoint As ESRI.ArcGIS.Geometry.IPoint
            Dim pPolyline As ESRI.ArcGIS.Geometry.IPolyline
            Dim pTextSymbol As ESRI.ArcGIS.Display.ITextSymbol
            Dim strText As String

            '函数初始化
            pElement = CType(pTextEle, ESRI.ArcGIS.Carto.IElement)

            pTextSymbol = pTextEle.Symbol

            strText = pTextEle.Text

            ' Any geometry other than a polygon or a point must be a polyline, or the cast below
            ' throws and the caller's handler closes the file.
            If pElement.Geometry.GeometryType = esriGeometryType.esriGeometryPolygon Then
                pArea = CType(pElement.Geometry, ESRI.ArcGIS.Geometry.IArea)
                pPoint = pArea.Centroid
            ElseIf pElement.Geometry.GeometryType = esriGeometryType.esriGeometryPoint Then
                pPoint = CType(pElement.Geometry, ESRI.ArcGIS.Geometry.IPoint)
            Else
                pPolyline = CType(pElement.Geometry, ESRI.ArcGIS.Geometry.IPolyline)
                pPoint = New ESRI.ArcGIS.Geometry.Point
                ' With the ratio flag True, 0.5 means half the line's length, so a 100 unit line
                ' gives the point 50 units from its start.
                pPolyline.QueryPoint(esriSegmentExtension.esriNoExtension, 0.5, True, pPoint)
            End If

            PrintLine(pFreeFile, 0)
            PrintLine(pFreeFile, "TEXT")
            PrintLine(pFreeFile, 5)
            PrintLine(pFreeFile, "2B")
            PrintLine(pFreeFile, 330)
            PrintLine(pFreeFile, "1F")

            PrintLine(pFreeFile, 100)
            PrintLine(pFreeFile, "AcDbEntity")
            PrintLine(pFreeFile, 8)                 '图层名称
            PrintLine(pFreeFile, strShapeName)
            ' Group 420 is the true colour as 0xRRGGBB; the symbol's RGB value holds red in its
            ' lowest byte and blue in its third.
            PrintLine(pFreeFile, 420)
            ' A pure red symbol with RGB 255 gives 255 * 65536 = 16711680, the value DXF reads as
            ' red.
            PrintLine(pFreeFile, (pTextSymbol.Color.RGB And &HFF) * 65536 + (pTextSymbol.Color.RGB And &HFF00) + ((pTextSymbol.Color.RGB \ 65536) And &HFF))
            PrintLine(pFreeFile, 100)
            PrintLine(pFreeFile, "AcDbText")

            '构造一个中心点位置
            PrintLine(pFreeFile, 10)
            PrintLine(pFreeFile, pPoint.X)
            PrintLine(pFreeFile, 20)
            PrintLine(pFreeFile, pPoint.Y)
            PrintLine(pFreeFile, 30)
            PrintLine(pFreeFile, pPoint.Z)

            PrintLine(pFreeFile, 40)
            ' The symbol size is divided by ten for the height in group 40, so a size 12 symbol
            ' gives a height of 1.2.
            PrintLine(pFreeFile, pTextSymbol.Size / 10)
            PrintLine(pFreeFile, 50)
            ' Group 50 takes the symbol's angle as the rotation, and group 1 the text itself.
            PrintLine(pFreeFile, pTextSymbol.Angle)
            PrintLine(pFreeFile, 1)
            PrintLine(pFreeFile, strText)
            PrintLine(pFreeFile, 100)
            PrintLine(pFreeFile, "AcDbText")

        End Sub

        ''' <summary>
        ''' Removes five shapefile parts with the given base name from the folder, which must end
        ''' with a backslash. Kill raises an error for a file that is not found, and the files after
        ''' it are then left in place.
        ''' </summary>
        Private Sub DeleteTemFile(ByVal pPath As String, ByVal strFileName As String)
            Kill(pPath & strFileName & ".shp")
            Kill(pPath & strFileName & ".shx")
            Kill(pPath & strFileName & ".sbx")
            Kill(pPath & strFileName & ".sbn")
            Kill(pPath & strFileName & ".dbf")
        End Sub
    End Class
End Namespace
