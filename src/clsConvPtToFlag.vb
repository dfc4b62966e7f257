' Turns the points of the layer selected in ArcMap's table of contents into edge flags or edge
' barriers on the Utility Network Analysis extension's current geometric network. OnClick checks
' the layer, asks frmFlagBarrier which kind to make, then calls SetSymbols, which both builds the
' marker symbol and looks up the extension, so it must run before the extension field is used.
' Each point is projected into the map's spatial reference and snapped to the nearest network edge
' by PointToEID. The search tolerance is the extension's pixel tolerance converted to map units by
' Pixels2MapUnits. Points with no valid edge are counted and reported at the end.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Imports System
Imports System.Runtime.InteropServices
Imports System.Drawing

'ARC GIS References
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.System
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.NetworkAnalysis
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' These GUIDs must match the ClassId, InterfaceId and EventsId constants that follow.
''' </summary>
<ComClass("25e6c727-26c1-4e8e-b747-e59e4dee0c4b", _
           "8e76ef4e-1bac-4da9-8dcc-0cbe075ea0ca", _
           "1e41c730-651e-4bc8-9a4c-2da5e26a2a79"), _
ProgId("DORDEZO.clsConvPtToFlag")> _
Public NotInheritable Class clsConvPtToFlag
    Inherits BaseCommand

    'guids are auto-generated for product release
    Public Const ClassId As String = "25e6c727-26c1-4e8e-b747-e59e4dee0c4b"
    Public Const InterfaceId As String = "8e76ef4e-1bac-4da9-8dcc-0cbe075ea0ca"
    Public Const EventsId As String = "1e41c730-651e-4bc8-9a4c-2da5e26a2a79"

    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support.
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support.
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", _
            registerType.GUID)
        ' Only the ArcMap category is used, matching the IMxApplication check in OnCreate.
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", _
          registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.m_category = "HEM" 'localizable text
        MyBase.m_caption = "Convert Points to Flags/Barriers"  'localizable text
        MyBase.m_message = "Convert Points to Flags/Barriers" 'localizable text
        MyBase.m_toolTip = "Convert Points to Flags/Barriers" 'localizable text
        MyBase.m_name = "HEM_ConvertPointsToFlags"   'unique id, non-localizable (e.g. "MyCategory_MyCommand")
        Try
            ' The resource name comes from the class name, giving "clsConvPtToFlag.bmp", which is
            ' looked up in this type's namespace. A lookup failure is only traced, and the button
            ' then has no image.
            Dim s As String = Me.GetType.Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType, s)
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub


    'Class level declarations
    Private m_application As IApplication
    ''' <summary>
    ''' Assigned only inside SetSymbols, so OnClick casts it only after SetSymbols has run.
    ''' </summary>
    Private m_pUtilityNetworkAnalysisExt As IUtilityNetworkAnalysisExt
    Private m_pGeometricNetwork As IGeometricNetwork

    ''' <summary>
    ''' Shared by every flag display made in one click; replaced on each SetSymbols call, and
    ''' becomes Nothing if the type is neither FLAG nor BARRIER.
    ''' </summary>
    Private m_pFlagSymbol As ISimpleMarkerSymbol

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            ' CType throws if the hook does not implement IApplication.
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True

            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub


    Public Overrides Sub OnClick()
        ' Declared outside Try so that Finally can still release the cursor when an exception is
        ' thrown partway through.
        Dim pFeatCursor As IFeatureCursor = Nothing
        Try

            '  Get the document, the active view and the selected layer
            Dim pMxDocument As IMxDocument
            Dim pActiveView As IActiveView
            Dim pPointLayer As IFeatureLayer
            Dim pNAExtBarriers As INetworkAnalysisExtBarriers
            Dim pFlagDisplay As IFlagDisplay
            Dim efd As IEdgeFlagDisplay
            pMxDocument = CType(m_application.Document, IMxDocument)
            ' The focus map serves as the active view, both for the pixel-to-map conversion and
            ' for the final refresh.
            pActiveView = pMxDocument.FocusMap
            ' The checks below test for Nothing first, because the later checks dereference the
            ' layer.
            pPointLayer = CType(pMxDocument.SelectedLayer, IFeatureLayer)

            'Check to make sure we have a single point layer
            If pPointLayer Is Nothing Then
                MsgBox("Must select a single point layer in the map's TOC.", MsgBoxStyle.Information, "HEM: Convert to Flag/Barrier")
                Return
            ElseIf TypeOf pPointLayer Is IGroupLayer Then
                MsgBox("A group layer is selected in the maps TOC. You need to  select a single point layer in the map's TOC.", MsgBoxStyle.Information, "HEM: Convert to Flag/Barrier")
                Return
            ElseIf pPointLayer.FeatureClass.ShapeType <> esriGeometryType.esriGeometryPoint Then
                MsgBox("Must select a single point layer in the map's TOC.", MsgBoxStyle.Information, "HEM: Convert to Flag/Barrier")
                Return
            End If

            Dim pFeatSel As IFeatureSelection
            pFeatSel = CType(pPointLayer, IFeatureSelection)

            If pFeatSel Is Nothing Then
                MsgBox("Must select point layer in the map's TOC.", MsgBoxStyle.Information, "HEM: Convert to Flag/Barrier")
                Return
            End If

            'Ask user if they want to create Barrier or Flag from points
            Dim frmI As New frmFlagBarrier
            ' ShowDialog blocks until the user chooses. A blank FlagOrBarrier means nothing was
            ' chosen, and the method returns before touching the network.
            frmI.ShowDialog()
            If frmI.FlagOrBarrier.Trim = "" Then Exit Sub

            'Create symbols for the flags, either barrier or flag symbol based on what user selected
            SetSymbols(frmI.FlagOrBarrier.Trim)

            'Cast extension to INetworkAnalysisExt and INetworkAnalysisExtFlags
            Dim pNetworkAnalysisExt As INetworkAnalysisExt
            ' This relies on SetSymbols having found the extension through FindExtensionByCLSID.
            pNetworkAnalysisExt = CType(m_pUtilityNetworkAnalysisExt, INetworkAnalysisExt)

            Dim pNAExtFlags As INetworkAnalysisExtFlags
            pNAExtFlags = CType(pNetworkAnalysisExt, INetworkAnalysisExtFlags)

            'Instantiate a PointToEID Object and specify its properties
            Dim pPointToEID As IPointToEID
            pPointToEID = New PointToEID
            With pPointToEID
                .GeometricNetwork = pNetworkAnalysisExt.CurrentNetwork
                .SourceMap = pMxDocument.FocusMap
                ' The extension's snap tolerance is in pixels. For example, 10 pixels with 5000
                ' map units visible across 1000 pixels gives a search radius of 50 map units.
                .SnapTolerance = Pixels2MapUnits(pNetworkAnalysisExt.SnapTolerance, pActiveView)
            End With

            'Create a cursor to loop through the points in the layer and add them as flags
            Dim pGeometry As IGeometry
            Dim pInFID As Long
            Dim propertyValue As Double
            ' With no selection, every feature in the class is converted; otherwise only the
            ' selected ones are.
            If pFeatSel.SelectionSet.Count = 0 Then
                pFeatCursor = pPointLayer.FeatureClass.Search(Nothing, True)
            Else
                pFeatSel.SelectionSet.Search(Nothing, True, pFeatCursor)
            End If

            'get the GN's INetElements interface for testing validity of NetElements
            Dim pNetElements As INetElements
            ' Used to reject element IDs that do not refer to a real edge in the logical network.
            pNetElements = CType(pNetworkAnalysisExt.CurrentNetwork.Network, INetElements)

            Dim iClass As Long, iFID As Long, iSubID As Long
            Dim nEdges As Long = 0
            Dim nErrors As Long = 0

            Dim pFeat As IFeature
            pFeat = pFeatCursor.NextFeature
            Do Until pFeat Is Nothing

                'Project the point into the map's spatial reference if needed
                Dim projectedPoint As IPoint = CType(pFeat.ShapeCopy, IPoint)
                ' This compares object identity, so a distinct but equivalent spatial reference
                ' object still triggers a projection.
                If Not projectedPoint.SpatialReference Is pMxDocument.FocusMap.SpatialReference Then
                    projectedPoint.Project(pMxDocument.FocusMap.SpatialReference)
                    projectedPoint.SpatialReference = pMxDocument.FocusMap.SpatialReference
                End If


                'Use PointToEID object to get the edge it is closest to
                pPointToEID.GetNearestEdge(projectedPoint, pInFID, pGeometry, propertyValue)

                'Check to make sure it is valid
                If pNetElements.IsValidElement(pInFID, esriElementType.esriETEdge) Then
                    ' The element ID is split into feature class ID, feature ID and sub-ID, which
                    ' the flag display needs in order to point at the network feature.
                    pNetElements.QueryIDs(pInFID, esriElementType.esriETEdge, iClass, iFID, iSubID)


                    'Generate a new flag display
                    pFlagDisplay = New EdgeFlagDisplay
                    With pFlagDisplay
                        .FeatureClassID = iClass
                        .FID = iFID
                        .SubID = iSubID
                        ' pGeometry is the snapped location on the edge returned by
                        ' GetNearestEdge, not the original point.
                        .Geometry = pGeometry
                        .Symbol = m_pFlagSymbol
                    End With

                    efd = CType(pFlagDisplay, IEdgeFlagDisplay)
                    ' The position along the edge reported by GetNearestEdge becomes the flag's
                    ' percentage.
                    efd.Percentage = propertyValue

                    ' The comparison ignores case, and any other non-blank answer is treated as a
                    ' barrier.
                    If frmI.FlagOrBarrier.ToUpper.Trim = "FLAG" Then
                        Call pNAExtFlags.AddEdgeFlag(efd)

                    Else

                        'if it is not flag, then it is barrier
                        pNAExtBarriers = CType(pNetworkAnalysisExt, INetworkAnalysisExtBarriers)

                        Call pNAExtBarriers.AddEdgeBarrier(efd)

                    End If


                    'increment the counter to keep track of how many flags have been made
                    nEdges = nEdges + 1
                    ' The status bar count is refreshed after each added edge, so it shows
                    ' progress during long runs.
                    m_application.StatusBar.Message(0) = nEdges & " edge flags/barriers added."

                Else
                    'if edge is not valid keep track of it as an error
                    nErrors = nErrors + 1

                End If

                'loop to next feature
                pFeat = pFeatCursor.NextFeature
            Loop


            'Refresh the flags
            pActiveView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)

            'Complete it successfully
            If nErrors > 0 Then
                ' A point counts as an error when its nearest-edge result is not a valid edge
                ' element.
                MsgBox("Could not create network flag or barrier from " & CStr(nErrors) & " of the points.", MsgBoxStyle.Information, "HEM: Convert Points to Flag/Barrier")
            End If

            'Clean up
            frmI = Nothing
            ' The cursor is released here and then set to Nothing, so the check in Finally skips a
            ' second release after a normal run.
            If Marshal.IsComObject(pFeatCursor) Then Marshal.ReleaseComObject(pFeatCursor)
            pFeatCursor = Nothing
            pFeatSel = Nothing
            pActiveView = Nothing
            pNetElements = Nothing
            pNetworkAnalysisExt = Nothing
            pNAExtBarriers = Nothing

            pNAExtFlags = Nothing
            pFlagDisplay = Nothing
            pPointLayer = Nothing

        Catch COMErr As COMException
            showErrorMessage(True, COMErr, "COM Error.")
        Catch exc As Exception
            showErrorMessage(True, exc, "HEM Error")
        Finally
            ' This runs only when an exception left the cursor set, so the COM cursor is still
            ' released.
            If pFeatCursor IsNot Nothing AndAlso Marshal.IsComObject(pFeatCursor) Then Marshal.ReleaseComObject(pFeatCursor)

        End Try
    End Sub

    ''' <summary>
    ''' Converts a pixel distance to map units by scaling it by the map width of one screen pixel.
    ''' Any error returns 0, which gives PointToEID a zero snap tolerance.
    ''' </summary>
    Private Function Pixels2MapUnits(ByVal lPixelDistance As Long, ByVal pActiveView As IActiveView) As Double
        Dim pTx As IDisplayTransformation

        Try
            Dim pRect As tagRECT
            Dim pAvEnvelope As IEnvelope
            Dim dxMap As Double
            Dim dm As Double
            Dim lxScreen As Long

            pTx = pActiveView.ScreenDisplay.DisplayTransformation
            pRect = pTx.DeviceFrame
            ' This is the device frame width in pixels; for example, right 1000 minus left 0 gives
            ' 1000.
            lxScreen = pRect.right - pRect.left

            pAvEnvelope = pTx.VisibleBounds
            dxMap = pAvEnvelope.Width

            ' Map units per pixel: 5000 visible map units over 1000 pixels gives 5.
            dm = dxMap / lxScreen

            Pixels2MapUnits = lPixelDistance * dm

        Catch COMErr As COMException
            Pixels2MapUnits = 0
        Catch exc As Exception
            Pixels2MapUnits = 0
        End Try
    End Function

    Private Sub SetSymbols(ByVal sType As String)
        'Create marker symbol
        Dim pColor As IRgbColor
        Dim pSimpMark As ISimpleMarkerSymbol

        Dim pUID As UID
        pUID = New UID

        Try

            'Modified for ArcGIS 10

            pUID.Value = "esriEditorExt.UtilityNetworkAnalysisExt"
            ' UID.Value takes the extension's ProgID here, and the lookup returns the loaded
            ' Utility Network Analysis extension.
            m_pUtilityNetworkAnalysisExt = m_application.FindExtensionByCLSID(pUID)

            ' Flags are drawn as green size-10 squares and barriers as red size-16 crosses; the
            ' input is upper-cased, so either case matches.
            If sType.ToUpper = "FLAG" Then

                pColor = New RgbColor
                With pColor
                    .Red = 0
                    .Green = 255
                    .Blue = 0
                End With

                pSimpMark = New SimpleMarkerSymbol
                With pSimpMark
                    .Color = pColor
                    .Style = esriSimpleMarkerStyle.esriSMSSquare
                    .Outline = False
                    .Size = 10
                End With


            ElseIf sType.ToUpper = "BARRIER" Then

                pColor = New RgbColor
                With pColor
                    .Red = 255
                    .Green = 0
                    .Blue = 0
                End With

                pSimpMark = New SimpleMarkerSymbol
                With pSimpMark
                    .Color = pColor
                    .Style = esriSimpleMarkerStyle.esriSMSCross
                    .Outline = False
                    ' Rotating the cross by 45 degrees draws it as an X.
                    .Angle = 45
                    .Size = 16
                End With

            End If


            'Set our properties and symbol
            m_pFlagSymbol = pSimpMark

            'Cleanup
            pUID = Nothing
            pColor = Nothing
            pSimpMark = Nothing

        Catch COMErr As COMException
            ' The error is reported here and not rethrown, so OnClick continues with whatever
            ' extension and symbol were set before the failure.
            showErrorMessage(True, COMErr, "COM Error.")
        Catch exc As Exception
            showErrorMessage(True, exc, "HEM Error")
        Finally

        End Try
    End Sub

End Class
