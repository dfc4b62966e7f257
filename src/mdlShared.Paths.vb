' Relates network trace results to reaches: trace edges and junctions become clsNetFeat lists,
' links get junction valences and edge feature IDs, the two end links of a path are picked by
' valence, and links are merged by reach code into reaches that are drawn as a group element or
' unioned into one polyline. QueryFromTo and GetPathProps read the valences that CalcValences
' writes, so it has to run before them. MergeReaches produces the reach collections that
' MakeGroupElement and GetFinalPolyline take. Every routine reports COM and other exceptions
' through showErrorMessage, and the functions then return Nothing.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase

Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.NetworkAnalysis


Imports DORDEZO.modConstants
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic


Partial Module mdlShared

    ''' <summary>
    ''' Highlights a geometry by drawing it lTimes on the screen display, pausing lMillisecs before
    ''' each pass. A clone is projected into the map's spatial reference, so the caller's geometry
    ''' is not reprojected. Only polylines, polygons and points get a symbol. Any other geometry
    ''' type leaves pSym unset, so the ROP2 assignment raises and the error goes to
    ''' showErrorMessage.
    ''' </summary>
    Public Sub Flash(ByVal pGeom As IGeometry, ByVal lTimes As Long, ByVal lMillisecs As Long)
        Dim pSym As ISymbol
        Dim i As Long
        Dim pGeom2 As IGeometry
        Dim pMapDoc As ESRI.ArcGIS.Carto.IMap

        Try
            pMapDoc = GetAV()

            pGeom2 = Clone(pGeom)
            pGeom2.Project(pMapDoc.SpatialReference)

            Select Case pGeom2.GeometryType
                Case esriGeometryType.esriGeometryPolyline
                    pSym = MakeLineSym(RGB(255, 0, 0), 2)

                Case esriGeometryType.esriGeometryPolygon
                    pSym = MakeFillSym(RGB(255, 0, 0))

                Case esriGeometryType.esriGeometryPoint
                    pSym = MakeMarkerSym(4)

            End Select

            ' The not-XOR pen combines the symbol colour with the pixels beneath it, and drawing
            ' the same shape again returns them to their prior state. A count of 2, as TestFlash
            ' passes, shows the shape once and then clears it.
            pSym.ROP2 = esriRasterOpCode.esriROPNotXOrPen

            Dim pScreenDisplay As ESRI.ArcGIS.Display.IScreenDisplay
            For i = 1 To lTimes
                System.Threading.Thread.Sleep(lMillisecs)
                ' The display is fetched anew on each pass and drawn with no screen cache, so each
                ' flash goes straight to the window's device context.
                pScreenDisplay = GetAV.ScreenDisplay
                pScreenDisplay.StartDrawing(pScreenDisplay.hDC, esriScreenCache.esriNoScreenCache)

                'output to temporary fixed symbol
                pScreenDisplay.SetSymbol(pSym)
                If pGeom2.GeometryType = esriGeometryType.esriGeometryPolyline Then
                    pScreenDisplay.DrawPolyline(pGeom2)
                ElseIf pGeom2.GeometryType = esriGeometryType.esriGeometryPoint Then
                    pScreenDisplay.DrawPoint(pGeom2)
                ElseIf pGeom2.GeometryType = esriGeometryType.esriGeometryPolygon Then
                    pScreenDisplay.DrawPolygon(pGeom2)
                End If

                pScreenDisplay.FinishDrawing()
                pScreenDisplay = Nothing
            Next i

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub


    ''' <summary>
    ''' Flashes pGeom twice with 100 ms pauses, and skips a null or empty geometry before Flash
    ''' tries to clone and project it.
    ''' </summary>
    Private Sub TestFlash(ByVal pGeom As IGeometry)
        Dim pSym As ISymbol

        Try
            If Not (pGeom Is Nothing) AndAlso Not pGeom.IsEmpty Then
                Flash(pGeom, 2, 100)
            End If
        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub


    'return a propertyset from pLinkDict with..
    '  AugLink.ReachCode for "to" reach
    '  RECode for "from" reach
    '  the measure from TReach whichever end touches is
    '  the to measure for "from"
    '
    Public Function GetPathProps(ByVal pLinkDict As VB.Collection) As ESRI.ArcGIS.esriSystem.IPropertySet
        Dim ouFromLink As clsLink   'The one NOT touching the start of the other link
        Dim ouToLink As clsLink     'The one touching the other link
        Dim pPropertySet As IPropertySet
        Dim sMsg As String

        Try
            pPropertySet = New PropertySet
            ' QueryFromTo hands back its links crosswise. ouToLink receives the link picked for a
            ' from-valence below 2, and ouFromLink receives the one picked for a to-valence below
            ' 2.
            QueryFromTo(pLinkDict, ouToLink, ouFromLink, sMsg)

            ' If either end link is missing, the set holds only Message with QueryFromTo's text,
            ' and no reach codes or measures.
            If ouFromLink Is Nothing Or ouToLink Is Nothing Then
                pPropertySet.SetProperty("Message", sMsg)
            Else

                pPropertySet.SetProperty("TReachCode", ouToLink.ReachCode)
                pPropertySet.SetProperty("FReachCode", ouFromLink.ReachCode)
                ' With several links, ouToLink was chosen because its FromValence is below 2, so
                ' TMeasure comes from its TMeasure. The FMeasure branch is reached only when a
                ' single link fills both roles whatever its valences.
                If ouToLink.FromValence < 2 Then
                    pPropertySet.SetProperty("TMeasure", ouToLink.TMeasure)
                Else
                    pPropertySet.SetProperty("TMeasure", ouToLink.FMeasure)
                End If

                ' Likewise, ouFromLink was chosen for a ToValence below 2, so with several links
                ' FMeasure is its FMeasure. With one link whose to-valence is 2 or more, its
                ' TMeasure is used instead.
                If ouFromLink.ToValence < 2 Then
                    pPropertySet.SetProperty("FMeasure", ouFromLink.FMeasure)
                Else
                    pPropertySet.SetProperty("FMeasure", ouFromLink.TMeasure)
                End If

            End If

            GetPathProps = pPropertySet

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            GetPathProps = Nothing  'If error, null the function to indicate failure
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            GetPathProps = Nothing  'If error, null the function to indicate failure
        End Try
    End Function

    'Go through the links to find the From and To links
    'where the From is the "From" node and the To link is
    'the "To" node.


    Public Sub QueryFromTo(ByVal pLinkColl As VB.Collection, ByRef pOutFromLink As clsLink, ByRef pOutToLink As clsLink, ByRef sMsg As String)
        ' Scans the links once. The link whose from-junction valence is below 2 becomes oTo, and
        ' the link whose to-junction valence is below 2 becomes oFrom. A single link fills both.
        Dim oTo, oFrom As clsLink
        Dim oLink As clsLink
        Dim i As Integer

        Try
            ' The outputs are cleared first, so a duplicate end, or an exception before the final
            ' two assignments, returns both as Nothing.
            pOutFromLink = Nothing
            pOutToLink = Nothing
            sMsg = ""

            ' With exactly one link, no valences are checked at all.
            If pLinkColl.Count = 1 Then
                'A trivial case, one link that is both the From and To
                oLink = pLinkColl.Item(1)
                oTo = oLink
                oFrom = oTo
            Else
                For i = 1 To pLinkColl.Count
                    oLink = pLinkColl.Item(i)
                    If oLink.FromValence < 2 Then
                        If oTo Is Nothing Then
                            oTo = oLink
                        Else
                            ' Leaving here returns both outputs as Nothing with this text. A
                            ' second qualifying link ends the scan at once.
                            sMsg = "duplicate TO end found"
                            Exit Sub
                        End If
                    End If
                    If oLink.ToValence < 2 Then
                        If oFrom Is Nothing Then
                            oFrom = oLink
                        Else
                            sMsg = "duplicate FROM end found"
                            Exit Sub
                        End If
                    End If
                Next
            End If

            ' The messages accumulate. With an empty collection the loop never runs and sMsg
            ' becomes "no TO link found no FROM link found". If only the FROM link is missing, the
            ' text starts with a space.
            If oTo Is Nothing Then sMsg = "no TO link found"
            If oFrom Is Nothing Then sMsg = sMsg & " no FROM link found"

            ' oTo goes out through pOutFromLink and oFrom through pOutToLink. When only one was
            ' found, it is still returned and the other stays Nothing.
            pOutFromLink = oTo
            pOutToLink = oFrom

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    'Go through the links collection and identify the distinct reaches
    'that are touched by the links.  Merge the links into a "reach".
    Public Function MergeReaches(ByVal pLinkColl As VB.Collection) As VB.Collection
        Dim oLink As clsLink, i As Integer, oReach As clsReach
        Dim pRelOp As ESRI.ArcGIS.Geometry.IRelationalOperator, bMergedFlag As Boolean
        Dim pReachColl As VB.Collection
        Dim pWS As ESRI.ArcGIS.Geodatabase.IWorkspace
        Dim pJ As Integer
        Dim dt As Date

        Try
            ' pWS is used only to look up each new reach's SM date through GetReachSMDate.
            pWS = RouteWorkspace
            pReachColl = New VB.Collection
            For i = 1 To pLinkColl.Count
                oLink = pLinkColl.Item(i)
                ' Links flagged GeometryFudged are skipped entirely and appear in no reach.
                If oLink.GeometryFudged = False Then
                    bMergedFlag = False     'Flag to indicate whether this link merged
                    'into an existing Reach

                    For pJ = 1 To pReachColl.Count
                        oReach = pReachColl.Item(pJ)
                        ' A link is tested against every reach with its reach code and merged into
                        ' each one it touches. Two existing reaches it bridges are not joined to
                        ' each other, so the result depends on link order. For example, links A
                        ' and C each touch B: in order A, C, B they give two reaches, but in order
                        ' A, B, C they give one.
                        If oReach.ReachCode = oLink.ReachCode Then
                            pRelOp = oReach.Geometry
                            'If the link touches a link in the reach, merge them
                            If pRelOp.Touches(oLink.Polyline) Then
                                ' Touches holds when the shapes meet without their interiors
                                ' crossing, such as at a shared end point. A link that overlaps
                                ' the reach's interior is not merged by this test.
                                bMergedFlag = True
                                oReach.Merge(oLink)
                            End If
                            pRelOp = Nothing
                        End If
                    Next
                    If bMergedFlag = False Then          'If no reach contained the link, add the link

                        ' A link that touched no reach of its code seeds a new reach. That reach
                        ' takes its reach code from the link and its SM date from GetReachSMDate
                        ' for that code.
                        oReach = New clsReach
                        oReach.Merge(oLink)
                        dt = GetReachSMDate(pWS, oReach.ReachCode)
                        If IsDate(dt) Then
                            oReach.ReachSMDate = dt
                        End If
                        pReachColl.Add(oReach)
                    End If
                Else

                End If
            Next

            ' The returned reaches keep the order in which their first link appeared in pLinkColl.
            MergeReaches = pReachColl

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            MergeReaches = Nothing
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            MergeReaches = Nothing
        End Try
    End Function

    'Given a collection of reaches, create an IGroupElement that will represent
    'the constituent reaches, and add the reach info as a custom property to
    'each IElement.

    Public Function MakeGroupElement(ByVal pReachColl As VB.Collection) As IGroupElement
        Dim ouGElement As ESRI.ArcGIS.Carto.IGroupElement

        Dim i As Integer
        Dim pApp As ESRI.ArcGIS.Framework.IApplication

        Dim pLineElement As ILineElement
        Dim pLineSymbol As ILineSymbol
        Dim pElementProperties As IElementProperties
        Dim pElement As ESRI.ArcGIS.Carto.IElement
        Dim pPropertySet As IPropertySet
        Dim pReach As clsReach

        Try
            pApp = GetHEMApp
            ' One symbol, 2.3 points wide in RGB(0, 21, 255), is shared by every line element.
            pLineSymbol = New SimpleLineSymbol
            With pLineSymbol
                .Width = (2.3)
                .Color = MakeColor(RGB(0, 21, 255))
            End With

            ouGElement = New ESRI.ArcGIS.Carto.GroupElement

            For i = 1 To pReachColl.Count
                pReach = pReachColl.Item(i)
                pLineElement = New ESRI.ArcGIS.Carto.LineElement
                pLineElement.Symbol = pLineSymbol

                pElement = pLineElement
                pElement.Geometry = pReach.Geometry

                'This is the information trip that will probably not be needed, but 
                'it might be handy, having reach info within the element.
                pElementProperties = pLineElement
                ' Each element gets its own property set carrying ReachCode, plus the reach's
                ' FMeas and TMeas under FMeasure and TMeasure. It is also named by its reach code,
                ' so an element can be matched back to its reach.
                pPropertySet = New PropertySet
                pPropertySet.SetProperty("ReachCode", pReach.ReachCode)
                pPropertySet.SetProperty("FMeasure", pReach.FMeas)
                pPropertySet.SetProperty("TMeasure", pReach.TMeas)
                pElementProperties.CustomProperty = pPropertySet
                pElementProperties.Name = pReach.ReachCode

                ' Elements are added in collection order, and an empty collection yields an empty
                ' group element.
                ouGElement.AddElement(pLineElement)
            Next

            MakeGroupElement = ouGElement

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            MakeGroupElement = Nothing
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            MakeGroupElement = Nothing
        End Try
    End Function
    'Take a collection of reaches (in upstream to downstream order, and
    'create a final polyline by unioning the reaches in order
    Public Function GetFinalPolyline(ByVal pReachColl As VB.Collection) As IPolyline
        Dim pPolyline As IPolyline
        Dim pTop2 As ITopologicalOperator2
        Dim pGeomBag As IGeometryBag
        Dim pGeomColl As ESRI.ArcGIS.Geometry.IGeometryCollection
        Dim pReach As clsReach
        Dim i As Integer

        Dim pMAware As IMAware
        Dim pZAware As IZAware

        Try
            ' pTop2 starts as an empty polyline and is filled only by ConstructUnion.
            pTop2 = New PolylineClass
            pGeomBag = New GeometryBag
            pGeomColl = pGeomBag

            For i = 1 To pReachColl.Count
                pReach = pReachColl.Item(i)
                pPolyline = Clone(pReach.Geometry)
                ' M and Z awareness is switched off on each cloned geometry, so the result carries
                ' neither.
                pMAware = pPolyline
                pMAware.MAware = False
                pZAware = pPolyline
                pZAware.ZAware = False

                ' The bag takes the first reach's spatial reference. Later reaches are added as
                ' they are, without projection.
                If i = 1 Then
                    pGeomBag.SpatialReference = pPolyline.SpatialReference
                    pGeomBag.Project(pPolyline.SpatialReference)
                End If

                pGeomColl.AddGeometry(pPolyline, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            Next

            ' After the loop, i is one past the count, so i > 2 means at least two reaches. Three
            ' reaches leave i at 4 and are unioned, while one reach leaves i at 2 and that single
            ' clone is returned. An empty collection never assigns pPolyline and returns Nothing.
            If i > 2 Then
                pTop2.ConstructUnion(pGeomBag)
                pPolyline = pTop2
            End If
            GetFinalPolyline = pPolyline

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            GetFinalPolyline = Nothing
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            GetFinalPolyline = Nothing
        End Try
    End Function

    'Get the results sets from a trace task and put them into a collection
    'of network features.
    Private Function HashResults(ByVal pNAExt As ESRI.ArcGIS.EditorExt.INetworkAnalysisExt, ByVal lType As ESRI.ArcGIS.Geodatabase.esriElementType) As VB.Collection
        ' Collects the distinct element IDs of the current trace task's result edges or junctions
        ' as clsNetFeat objects typed EDGE or JUNCTION. Junction entries start at valence 0, the
        ' value IncrementValence counts up from.
        Dim pEnumNetEID As ESRI.ArcGIS.Geodatabase.IEnumNetEID
        Dim lCount As Long
        Dim pNetFeatColl As VB.Collection
        Dim bExists As Boolean
        Dim j As Integer
        Dim pNetFeat As clsNetFeat
        Dim pTraceTaskResults As ESRI.ArcGIS.EditorExt.ITraceTaskResults
        Dim pTraceTasks As ESRI.ArcGIS.EditorExt.ITraceTasks
        Dim sType As String

        Try
            pNetFeatColl = New VB.Collection

            ' The network analysis extension is read through its ITraceTasks interface, and its
            ' current task supplies the result sets.
            pTraceTasks = pNAExt
            pTraceTaskResults = pTraceTasks.CurrentTask

            If lType = esriElementType.esriET_Edge Then
                sType = "EDGE"  ' The human readable element type (EDGE or JUNCTION).
                pEnumNetEID = pTraceTaskResults.ResultEdges
            Else
                sType = "JUNCTION"
                pEnumNetEID = pTraceTaskResults.ResultJunctions
            End If

            ' With no enumerator, the jump skips the assignment, so the function returns Nothing
            ' rather than an empty collection.
            If pEnumNetEID Is Nothing Then GoTo done
            pEnumNetEID.Reset()
            Dim lEID As Long

            lEID = pEnumNetEID.Next
            ' An element ID of 0 ends the enumeration.
            Do Until lEID = 0
                bExists = False
                ' Duplicates are found by a linear scan of the entries gathered so far. Each EID
                ' is therefore kept once in first-seen order, at a cost of about n²/2 comparisons
                ' for n results.
                For j = 1 To pNetFeatColl.Count
                    pNetFeat = pNetFeatColl.Item(j)
                    If pNetFeat.EID = lEID Then
                        bExists = True
                        Exit For
                    End If
                Next
                If bExists = False Then
                    pNetFeat = New clsNetFeat
                    pNetFeat.Type = sType
                    pNetFeat.EID = lEID
                    If sType = "JUNCTION" Then pNetFeat.Valence = 0
                    pNetFeatColl.Add(pNetFeat)
                End If
                lEID = pEnumNetEID.Next
            Loop

            HashResults = pNetFeatColl
done:
            Exit Function

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
            HashResults = Nothing
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            HashResults = Nothing
        End Try
    End Function


    'Get the valences for the "links" (edges) in "links Junctions" and
    'add them to pLinkColl
    Public Sub CalcValences(ByVal pLinkColl As VB.Collection, ByVal pJColl As VB.Collection)
        ' Counts in pJColl how many link ends fall on each junction, then copies those counts into
        ' each link's FromValence and ToValence. A junction first met here enters at 0, so its
        ' first end is not counted. With an empty pJColl, a junction shared by two links ends at
        ' 1, while one already present at 0, as HashResults adds them, ends at 2.
        Dim oNetFeat As clsNetFeat
        Dim oLink As clsLink
        Dim i, j As Integer

        Try
            'First calculate the valences of the Junctions by counting the
            'number of occurences of their EID in the edges

            For i = 1 To pLinkColl.Count
                ' Both ends of every link are counted before any link reads a valence, so the
                ' second loop sees the final totals.
                oLink = pLinkColl.Item(i)
                IncrementValence(oLink.FromJunction, pJColl)
                IncrementValence(oLink.ToJunction, pJColl)
            Next
            'Then, for each link, look up it's From and To Junction ID's
            'in JColl, and assign the valences from there
            For i = 1 To pLinkColl.Count
                oLink = pLinkColl.Item(i)
                ' Every junction entry is checked rather than just the first match, so duplicate
                ' EIDs in pJColl leave the link with the valence of the last one.
                For j = 1 To pJColl.Count
                    oNetFeat = pJColl.Item(j)
                    If oNetFeat.EID = oLink.FromJunction Then
                        oLink.FromValence = oNetFeat.Valence
                    End If
                    ' A link whose from and to junctions share one EID has that junction counted
                    ' twice and gets the same value for both valences.
                    If oNetFeat.EID = oLink.ToJunction Then
                        oLink.ToValence = oNetFeat.Valence
                    End If
                Next
            Next

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub
    ''' <summary>
    ''' Adds one to the valence of every pJColl entry with EID lEID, or appends a new entry at
    ''' valence 0 when none matches. A collection built only here therefore holds, for each
    ''' junction, one less than the number of link ends on it.
    ''' </summary>
    Public Sub IncrementValence(ByVal lEID As Long, ByVal pJColl As VB.Collection)
        Dim i, j As Integer
        Dim pNetFeat As clsNetFeat
        Dim bExists As Boolean

        Try
            bExists = False
            For j = 1 To pJColl.Count
                pNetFeat = pJColl.Item(j)
                If pNetFeat.EID = lEID Then
                    bExists = True
                    i = pNetFeat.Valence
                    pNetFeat.Valence = i + 1
                End If
            Next
            ' This branch is what makes a junction's first occurrence count as 0 rather than 1.
            If bExists = False Then
                pNetFeat = New clsNetFeat
                pNetFeat.EID = lEID
                pNetFeat.Valence = 0
                pJColl.Add(pNetFeat)
            End If

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub
    'The edge feature class is fragile for whatever reason when it comes
    'time to step trough it looking for edge features.
    'So, get the class and ID from the edge EID.
    '29 July 2004
    Public Sub CalcIDs(ByVal pLinkColl As VB.Collection, ByVal pNetElements As ESRI.ArcGIS.Geodatabase.INetElements)
        ' For every link, resolves its edge EID into the class ID, object ID and sub ID of the
        ' edge feature, and stores them on the link. The feature can then be reached without
        ' stepping through the edge feature class.
        Dim i As Integer
        Dim oLink As clsLink
        Dim lEID As Long
        Dim lClass, lOID, lSubID As Long

        Try
            For i = 1 To pLinkColl.Count
                oLink = pLinkColl.Item(i)
                lEID = oLink.EdgeEID
                ' QueryIDs fills lClass, lOID and lSubID by reference. An exception partway
                ' through leaves earlier links updated and later ones untouched.
                pNetElements.QueryIDs(lEID, ESRI.ArcGIS.Geodatabase.esriElementType.esriET_Edge, lClass, lOID, lSubID)
                oLink.ClassID = lClass
                oLink.OID = lOID
                oLink.SubID = lSubID
            Next

        Catch ex As System.Runtime.InteropServices.COMException
            Call showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub


End Module
