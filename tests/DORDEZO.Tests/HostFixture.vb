Imports System.Linq
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Builds the host the add-in runs in: a fresh workspace (through the stand-in's workspace factory)
''' and an ArcMap application whose focus map shows a layer for each feature class of it; the
''' add-in's editor extension registered for an Editor; and the data, dialog and row helpers the
''' tests share.
''' </summary>
Public Module HostFixture

    ''' <summary>A new empty folder under the temporary folder.</summary>
    Public Function NewTempFolder() As String
        Dim sDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "DORDEZO.Tests", Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(sDir)
        Return sDir
    End Function

    ''' <summary>A new empty personal geodatabase in a temporary folder.</summary>
    Public Function NewWorkspace() As IWorkspace
        Dim sDir As String = NewTempFolder()
        Dim pFactory As IWorkspaceFactory = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
        pFactory.Create(sDir, "Test.mdb", Nothing, 0)
        Return pFactory.OpenFromFile(IO.Path.Combine(sDir, "Test.mdb"), 0)
    End Function

    ''' <summary>
    ''' A new ArcMap application whose focus map has the layers and tables of ws as the host program
    ''' adds them; it becomes mdlShared.Application.
    ''' </summary>
    Public Function NewArcMap(Optional ByVal ws As IWorkspace = Nothing) As ESRI.ArcGIS.ArcMap.Application
        Dim pApp As New ESRI.ArcGIS.ArcMap.Application
        If ws IsNot Nothing Then ArcMapHost.Program.AddLayers(pApp, ws)
        DORDEZO.mdlShared.Application = pApp
        Return pApp
    End Function

    ''' <summary>The host program's ArcMap window over app and ws, not shown: its table of contents
    ''' ("Layers"), and its idle work, which brings back forms a hidden dialog left disabled.</summary>
    Public Function HostWindow(ByVal app As ESRI.ArcGIS.ArcMap.Application, ByVal ws As IWorkspace) As ArcMapHost.MainForm
        Dim pRegistry As New ArcMapHost.AddInRegistry(GetType(ArcMapHost.MainForm).Assembly)
        Dim pForm As New ArcMapHost.MainForm(app, New ArcMapHost.CommandBarBuilder(app, pRegistry), False, ws, Nothing)
        app.MainWindowHandle = pForm.Handle.ToInt32()
        Return pForm
    End Function

#Region "ArcMap: layers, commands, the toolbar's combos and the editor"
    ''' <summary>The feature layer named sName in the focus map of app (Nothing if there is none).</summary>
    Public Function LayerNamed(ByVal app As ESRI.ArcGIS.ArcMap.Application, ByVal sName As String) As IFeatureLayer
        Dim pEnum As IEnumLayer = CType(app.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.Layers(Nothing, True)
        pEnum.Reset()
        Dim pLayer As ILayer = pEnum.Next()
        Do Until pLayer Is Nothing OrElse pLayer.Name = sName
            pLayer = pEnum.Next()
        Loop
        Return CType(pLayer, IFeatureLayer)
    End Function

    ''' <summary>The item of app's command bars with this ProgID, as the host's command list creates it (OnCreate called).</summary>
    Public Function CommandItem(ByVal app As ESRI.ArcGIS.ArcMap.Application, ByVal sProgID As String) As ESRI.ArcGIS.Framework.ICommandItem
        Dim pUID As New ESRI.ArcGIS.esriSystem.UID
        pUID.Value = sProgID
        Return app.Document.CommandBars.Find(pUID)
    End Function

    ' The combos are Friend controls of the toolbar's user controls; the tests reach them by name.
    Public Function TaskCombo() As ComboBox
        Return CType(mUCEditTask.Controls("cboEditTask"), ComboBox)
    End Function

    Public Function TargetCombo() As ComboBox
        Return CType(mUCEditTarget.Controls("cboEditTarget"), ComboBox)
    End Function

    ''' <summary>The key under which the add-in's editor extension clsEditEvents is registered in EditorExtensions.</summary>
    Public ReadOnly EditEventsRegistryKey As String = "HKEY_CLASSES_ROOT\CLSID\{" & GetType(clsEditEvents).GUID.ToString() & "}"

    ''' <summary>
    ''' Event classes made in ws by CreateEventObjects (through an ArcMap of their own), each given
    ''' as "name:kind" (POINT, LINE or AREA).
    ''' </summary>
    Public Sub CreateEventClasses(ByVal ws As IWorkspace, ByVal ParamArray sClasses() As String)
        Dim pSetupApp As ESRI.ArcGIS.ArcMap.Application = NewArcMap()
        For Each sClass As String In sClasses
            Dim s() As String = sClass.Split(":"c)
            Assert.NotNull(CreateEventObjects(pSetupApp, ws, s(0), s(1), False, False, New ProjectedCoordinateSystem))
        Next
    End Sub

    ''' <summary>Registers clsEditEvents in EditorExtensions and returns the Editor of app, which creates and starts it.</summary>
    Public Function NewEditorWithHEMExtension(ByVal app As ESRI.ArcGIS.ArcMap.Application) As Editor
        clsEditEvents.Reg(EditEventsRegistryKey)
        Return New Editor(app)
    End Function

    ''' <summary>
    ''' Stops editing (without saving), shuts the editor down, unregisters clsEditEvents and disposes
    ''' of the Edit Task and Edit Target controls.
    ''' </summary>
    Public Sub ShutDownEditorWithHEMExtension(ByVal pEditor As Editor)
        If pEditor.EditState = esriEditState.esriStateEditing Then pEditor.StopEditing(False)
        pEditor.Shutdown()
        clsEditEvents.Unreg(EditEventsRegistryKey)
        mUCEditTask.Dispose()
        mUCEditTarget.Dispose()
        mUCEditTask = Nothing
        mUCEditTarget = Nothing
    End Sub
#End Region

#Region "Data builders"
    ''' <summary>A field; text fields are 50 long, a geometry field holds eShape.</summary>
    Public Function NewField(ByVal sName As String, ByVal eType As esriFieldType, Optional ByVal eShape As esriGeometryType = esriGeometryType.esriGeometryNull) As IField
        Dim pField As IFieldEdit = New Field
        pField.Name = sName
        pField.Type = eType
        If eType = esriFieldType.esriFieldTypeString Then pField.Length = 50
        If eType = esriFieldType.esriFieldTypeGeometry Then
            Dim pDef As IGeometryDefEdit = New GeometryDef
            pDef.GeometryType = eShape
            pField.GeometryDef = pDef
        End If
        Return pField
    End Function

    ''' <summary>An empty feature class: OBJECTID, Shape, then the text fields given.</summary>
    Public Function NewClass(ByVal ws As IWorkspace, ByVal sName As String, ByVal eShape As esriGeometryType, ByVal ParamArray sTextFields() As String) As IFeatureClass
        Dim pFields As IFieldsEdit = New Fields
        pFields.AddField(NewField("OBJECTID", esriFieldType.esriFieldTypeOID))
        pFields.AddField(NewField("Shape", esriFieldType.esriFieldTypeGeometry, eShape))
        For Each s As String In sTextFields
            pFields.AddField(NewField(s, esriFieldType.esriFieldTypeString))
        Next
        Return CType(ws, IFeatureWorkspace).CreateFeatureClass(sName, pFields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
    End Function

    Public Function Pt(ByVal x As Double, ByVal y As Double, Optional ByVal m As Double = Double.NaN) As IPoint
        Dim p As IPoint = New ESRI.ArcGIS.Geometry.Point
        p.X = x
        p.Y = y
        p.M = m
        Return p
    End Function

    ''' <summary>A straight line from (x1, y1) measured m1 to (x2, y2) measured m2; M-aware unless m1 is NaN.</summary>
    Public Function Line(ByVal x1 As Double, ByVal y1 As Double, ByVal m1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal m2 As Double) As IPolyline
        Dim pLine As New Polyline
        CType(pLine, IMAware).MAware = Not Double.IsNaN(m1)
        CType(pLine, IPointCollection).AddPoint(Pt(x1, y1, m1))
        CType(pLine, IPointCollection).AddPoint(Pt(x2, y2, m2))
        Return pLine
    End Function

    ''' <summary>The closed square with corner (x, y) and side d.</summary>
    Public Function Square(ByVal x As Double, ByVal y As Double, ByVal d As Double) As IPolygon
        Dim pPoly As New Polygon
        For Each p As IPoint In New IPoint() {Pt(x, y), Pt(x, y + d), Pt(x + d, y + d), Pt(x + d, y), Pt(x, y)}
            CType(pPoly, IPointCollection).AddPoint(p)
        Next
        Return pPoly
    End Function

    ''' <summary>Sets the fields of the row to the values given as name/value pairs and stores it.</summary>
    Public Sub SetValues(ByVal pRow As IRow, ByVal ParamArray pairs() As Object)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            pRow.Value(pRow.Fields.FindField(CStr(pairs(i)))) = pairs(i + 1)
        Next
        pRow.Store()
    End Sub

    ''' <summary>The rows of a table (ordered by ObjectID), as "v1,v2,..." per row joined by "|".</summary>
    Public Function Rows(ByVal pTable As ITable, ByVal ParamArray fields() As String) As String
        Dim pCursor As ICursor = pTable.Search(Nothing, False)
        Dim lRows As New List(Of String)
        Dim pRow As IRow = pCursor.NextRow
        Do Until pRow Is Nothing
            lRows.Add(String.Join(",", fields.Select(Function(f) Convert.ToString(pRow.Value(pRow.Fields.FindField(f))))))
            pRow = pCursor.NextRow
        Loop
        Return String.Join("|", lRows)
    End Function
#End Region

#Region "Dialogs"
    ''' <summary>The control named sName on f (the forms' controls are Friend to the add-in).</summary>
    Public Function Ctl(Of T As Control)(ByVal f As Control, ByVal sName As String) As T
        Return CType(f.Controls.Find(sName, True)(0), T)
    End Function

    ''' <summary>The open form of the type shown last.</summary>
    Public Function OpenForm(Of T As Form)() As T
        Return System.Windows.Forms.Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    ''' <summary>An answer that runs act on the dialog after the answerer's tick (so that a message
    ''' box it opens is answered by the next queued answer) and leaves the dialog open.</summary>
    Public Function Later(ByVal act As Action(Of Form)) As Func(Of Form, DialogResult)
        Return Function(f)
                   f.BeginInvoke(New MethodInvoker(Sub() act(f)))
                   Return DialogResult.None
               End Function
    End Function

    ''' <summary>The messages the answerer saw that report an error.</summary>
    Public Function Errors(ByVal d As DialogAnswerer) As List(Of String)
        Return d.Seen.FindAll(Function(s) s.Contains("Error"))
    End Function

    ''' <summary>Closes and disposes of every open form.</summary>
    Public Sub CloseOpenForms()
        For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
            f.Dispose()
        Next
    End Sub
#End Region

End Module
