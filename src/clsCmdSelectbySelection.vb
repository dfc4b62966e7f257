' Collects the features currently selected on the focus map's qualifying layers and hands them as
' one set to SelEvents, acting as an ArcMap command. OnCreate stores the hook as Application,
' which OnClick and Enabled both read, and Enabled also caches the editor in m_pEditor on each
' read. Which layers contribute depends on the task chosen in mUCEditTask's combo box, and for the
' Copy Event task also on the layer named in mUCEditTarget's combo box. The command is enabled
' only while an edit session is running and the chosen task is not one of the create or measure
' tasks listed in Enabled.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry


Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile

<ComClass(clsCmdSelectbySelection.ClassId, clsCmdSelectbySelection.InterfaceId, clsCmdSelectbySelection.EventsId)> _
Public Class clsCmdSelectbySelection
    Inherits BaseCommand
    Private m_pActiveView As IActiveView
    Private m_pEditor As IEditor

    Public Const ClassId As String = "574844C0-D4EF-4385-B97A-F58BB3752DD1"
    Public Const InterfaceId As String = "6BE3D542-FEAE-4650-931F-5AAB1E5D4DC4"
    Public Const EventsId As String = "0FD8AA92-5738-441F-BE4C-B4ABEEC072CD"

    Public Sub New()
        MyBase.New()
        m_category = "HEM" 'localizable text
        m_caption = "Select by Selected" 'localizable text
        m_message = "Opens the Select Event Candidate form the existing map selection set." 'localizable text 
        m_toolTip = "Opens the Select Event Candidate form the existing map selection set." 'localizable text 
        m_name = "HEM Event Select by Selection"
        Try
            Dim s As System.IO.Stream
            ' The image is an embedded resource read through the assembly that holds
            ' clsToolSelectEvent, so the name passed here must match the embedded name exactly,
            ' DORDEZO prefix included.
            s = GetType(clsToolSelectEvent).Assembly.GetManifestResourceStream("DORDEZO.imgHEMEventSelectbySelect.bmp")
            m_bitmap = New Bitmap(s)
        Catch e As ArgumentException
            ' Only a failure raised by Bitmap's stream constructor clears the image, leaving the
            ' command without a bitmap; any other ArgumentException is swallowed as well, and the
            ' command still loads.
            If e.TargetSite.ToString = "Void .ctor(System.IO.Stream)" Then
                m_bitmap = Nothing
            End If
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' hook will be nothing if called from arccatalog
        If hook Is Nothing Then
            ' With no hook, Application is left as it was and nothing else is set up.
            Exit Sub
        End If

        ' Only an ArcMap hook is stored; for any other host Application keeps its earlier value,
        ' which OnClick and Enabled then use.
        If TypeOf (hook) Is IMxApplication Then
            Application = hook
        End If

    End Sub

    Public Overrides Sub OnClick()
        Try
            Dim pFcursor As IFeatureCursor
            ' One Set gathers features from every qualifying layer so that SelEvents receives them
            ' all in a single call.
            Dim pEnumEvents As ESRI.ArcGIS.esriSystem.Set
            pEnumEvents = New ESRI.ArcGIS.esriSystem.Set
            Dim pMxDoc As IMxDocument
            pMxDoc = Application.Document
            'Build all candidate sets
            Dim pUID As UID
            Dim pEnumLayer As IEnumLayer
            Dim layer As ILayer
            Dim pFeatLayer As IFeatureLayer
            pUID = New UID
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            Dim pMap As IMap
            pMap = pMxDoc.FocusMap
            ' Layers returns only the layers of the type this UID identifies, and the True
            ' argument makes it recurse into group layers as well.
            pEnumLayer = pMap.Layers(pUID, True)
            pEnumLayer.Reset()
            layer = pEnumLayer.Next
            Do Until layer Is Nothing
                ' Invalid layers, such as ones whose data source cannot be opened, are skipped
                ' before their FeatureClass is touched.
                If layer.Valid Then
                    If TypeOf layer Is IFeatureLayer Then
                        pFeatLayer = layer
                        ' Only layers whose feature class has a Permanent_Identifier field are
                        ' candidates; all others are passed over.
                        If pFeatLayer.FeatureClass.Fields.FindField("Permanent_Identifier") = -1 Then
                            'this is not a response feature layer
                        Else
                            Dim pFeatureClass As IFeatureClass
                            Dim continueUpdate As Boolean
                            pFeatureClass = pFeatLayer.FeatureClass
                            continueUpdate = False
                            ' continueUpdate decides whether this layer's selection is gathered:
                            ' Update Point Event accepts only point classes and Update Line Event
                            ' only polyline classes, so under Update Line Event a selected point
                            ' layer contributes nothing.
                            If mUCEditTask.cboEditTask.SelectedItem = "Update Point Event" And pFeatureClass.ShapeType = esriGeometryType.esriGeometryPoint Then
                                continueUpdate = True
                            End If
                            If mUCEditTask.cboEditTask.SelectedItem = "Update Line Event" And pFeatureClass.ShapeType = esriGeometryType.esriGeometryPolyline Then
                                continueUpdate = True
                            End If
                            If mUCEditTask.cboEditTask.SelectedItem = "Copy Event" Then
                                Dim pCopyLayer As IFeatureLayer
                                Dim pCopyFeatureClass As IFeatureClass
                                Dim p_layer As ILayer
                                ' For Copy Event the layer is accepted only when its shape type
                                ' equals that of the target layer named in mUCEditTarget, for
                                ' example a polyline layer when the target is a polyline layer.
                                p_layer = getLayerByName2(mUCEditTarget.cboEditTarget.SelectedItem)
                                pCopyLayer = CType(p_layer, IFeatureLayer)
                                pCopyFeatureClass = pCopyLayer.FeatureClass
                                If pFeatureClass.ShapeType = pCopyFeatureClass.ShapeType Then continueUpdate = True

                            End If
                            ' Any task other than the three handled above places no shape
                            ' restriction on the layer.
                            If mUCEditTask.cboEditTask.SelectedItem <> "Update Line Event" And _
                                mUCEditTask.cboEditTask.SelectedItem <> "Update Point Event" And _
                                mUCEditTask.cboEditTask.SelectedItem <> "Copy Event" Then
                                continueUpdate = True
                            End If
                            If continueUpdate Then
                                ' Layers that are not selectable are left out even if they hold a
                                ' selection.
                                If pFeatLayer.Selectable Then
                                    Dim pFeatureSelection As IFeatureSelection
                                    Dim pSelectionSet As ISelectionSet
                                    Dim pFeature As IFeature
                                    pFeatureSelection = pFeatLayer
                                    pSelectionSet = pFeatureSelection.SelectionSet
                                    If pSelectionSet.Count > 0 Then
                                        ' Recycling is off, so each NextFeature returns a separate
                                        ' feature object; the Set keeps every one of them, which a
                                        ' recycling cursor reusing a single object would defeat.
                                        pSelectionSet.Search(Nothing, False, pFcursor)
                                        pFeature = pFcursor.NextFeature()
                                        Do Until pFeature Is Nothing

                                            pEnumEvents.Add(pFeature)
                                            pFeature = pFcursor.NextFeature()
                                        Loop
                                        ' The cursor reference is dropped and a collection forced
                                        ' so its COM object can be freed before the next layer is
                                        ' searched.
                                        pFcursor = Nothing
                                        GC.Collect()
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                layer = pEnumLayer.Next
            Loop
            ' SelEvents is called only when at least one feature was gathered, so an empty map
            ' selection does nothing.
            If pEnumEvents.Count > 0 Then
                SelEvents(pEnumEvents)
            End If

        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    Public Overrides ReadOnly Property [Enabled]() As Boolean
        Get
            ' Any exception, such as a missing editor leaving m_pEditor as Nothing, falls through
            ' the empty handlers, and the property then returns False, the default for Boolean.
            Try

                Dim pEditorUID As ESRI.ArcGIS.esriSystem.UID
                pEditorUID = New ESRI.ArcGIS.esriSystem.UID
                pEditorUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
                m_pEditor = Application.FindExtensionByCLSID(pEditorUID)
                ' Outside an edit session the command is off; otherwise UCase makes the task
                ' comparison case-insensitive, so a task such as Create Line Event disables it,
                ' while any other task, Update Point Event among them, enables it.
                If m_pEditor.EditState = esriEditState.esriStateNotEditing Then
                    Return False
                ElseIf UCase(mUCEditTask.cboEditTask.SelectedItem) = "CREATE POINT EVENT" Or _
                    UCase(mUCEditTask.cboEditTask.SelectedItem) = "CREATE LINE EVENT" Or _
                    UCase(mUCEditTask.cboEditTask.SelectedItem) = "CREATE MULTIPLE EVENTS UPSTREAM" Or _
                    UCase(mUCEditTask.cboEditTask.SelectedItem) = "CREATE MULTIPLE EVENTS DOWNSTREAM" Or _
                    UCase(mUCEditTask.cboEditTask.SelectedItem) = "GO X DISTANCE" Or _
                    UCase(mUCEditTask.cboEditTask.SelectedItem) = "MEASURE LINEAR DISTANCE" Then
                    Return False
                Else
                    Return True
                End If
            Catch COMex As System.Runtime.InteropServices.COMException

            Catch ex As Exception

            Finally

            End Try
        End Get
    End Property
End Class
