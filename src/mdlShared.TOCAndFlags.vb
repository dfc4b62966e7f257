' Finds layers and feature classes in the ArcMap focus map by naming pattern, and builds
' route-referenced flags from a clicked point. MakeFlag is the main path. It gathers nearby route
' candidates and narrows them using the shared RouteLocation options together with
' GetClosestPointInCandidates and GetTopoftheDownCandidates. If more than one candidate is left,
' the user picks one. It then snaps the point to a rounded measure through GetRoundedPoint and
' returns a clsEMFlag carrying reach code, percentage and reach date. MakeFlag stores its
' application in the shared GetHEMApp, which the TOC lookups fall back to when no application is
' passed.
Imports System
Imports System.Data.OleDb
Imports System.Math
Imports System.Type
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.NetworkAnalysis
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem

Partial Public Module mdlShared

#Region "Generic methods"

#Region "TOC Related"

    ''' <summary>
    ''' Walks the focus map's layers matching the given UID, including those nested in group layers
    ''' because the recursive flag is True. Returns the feature class of the first valid layer that
    ''' fits pType, compared without regard to case. "EVENT" needs the browse name to equal pFCName;
    ''' "ROUTE" needs a name ending in FLOWLINE; "NHDWATERBODY" one ending in WATERBODY; "NHDPOINT"
    ''' one ending in POINT that also contains NHD. For example, pType "route" matches a layer named
    ''' NHDFlowline. An unknown pType or no match runs off the loop and yields Nothing, as errors do
    ''' after being shown.
    ''' </summary>
    Public Function GetFCFromTOC(ByVal pType As String, Optional ByVal pFCName As String = "", Optional ByVal pApp As IApplication = Nothing) As IFeatureClass

        Try
            Dim pUID As New ESRI.ArcGIS.esriSystem.UID
            Dim pMxDoc As IMxDocument
            Dim pMap As IMap
            Dim pEnumLyr As IEnumLayer
            Dim pID As IDataset
            Dim pActiveView As IActiveView
            Dim pLayer As ILayer
            Dim pFeatureLayer As IFeatureLayer2
            Dim pFClass As IFeatureClass
            Dim pFLayer As IFeatureLayer
            Dim pP As IPoint
            Dim pApp2 As IApplication

            ' Without an explicit application the shared GetHEMApp is used, so it must already
            ' have been set, for example by an earlier MakeFlag call.
            If pApp Is Nothing Then
                pApp2 = GetHEMApp
                pMxDoc = CType(pApp2.Document, IMxDocument)
            Else
                pMxDoc = CType(pApp.Document, IMxDocument)
            End If
            pMap = pMxDoc.FocusMap
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pEnumLyr = pMap.Layers(pUID, True)
            pEnumLyr.Reset()
            pLayer = pEnumLyr.Next

            Do Until pLayer Is Nothing
                ' Layers whose Valid is False are skipped before FeatureClass is read from them.
                If pLayer.Valid Then
                    pFeatureLayer = CType(pLayer, IFeatureLayer2)
                    pFClass = pFeatureLayer.FeatureClass
                    pID = CType(pFClass, IDataset)
                    ' Only the last characters of the browse name are compared for the suffix
                    ' cases, so "MyFlowline" also counts as a route.
                    Select Case UCase(pType)
                        Case "EVENT"
                            If UCase(pID.BrowseName) = UCase(pFCName) Then
                                pFLayer = pFeatureLayer
                                Return pFClass
                            End If
                        Case "ROUTE"
                            If UCase(Right(pID.BrowseName, 8)) = UCase("FLOWLINE") Then
                                pFLayer = pFeatureLayer
                                Return pFClass
                            End If
                        Case "NHDWATERBODY"
                            If UCase(Right(pID.BrowseName, 9)) = UCase("WATERBODY") Then
                                pFLayer = pFeatureLayer
                                Return pFClass
                            End If
                        Case "NHDPOINT"
                            If UCase(Right(pID.BrowseName, 5)) = UCase("POINT") And InStr(UCase(pID.BrowseName), "NHD") > 0 Then
                                pFLayer = pFeatureLayer
                                Return pFClass
                            End If
                    End Select
                End If
                pLayer = pEnumLyr.Next
            Loop
        Catch ex As COMException

            showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception

            showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        Finally
        End Try
    End Function
    ''' <summary>
    ''' Uses the same layer walk and pType matching rules as GetFCFromTOC, but returns the matching
    ''' feature layer itself instead of its class. No match, an unknown pType or an error all give
    ''' Nothing.
    ''' </summary>
    Public Function GetLayerFromTOC(ByVal pType As String, Optional ByVal pFCName As String = "", Optional ByVal pApp As IApplication = Nothing) As IFeatureLayer

            Dim pUID As New ESRI.ArcGIS.esriSystem.UID
        Try

            Dim pMxDoc As IMxDocument
            Dim pMap As IMap
            Dim pEnumLyr As IEnumLayer
            Dim pID As IDataset
            Dim pActiveView As IActiveView
            Dim pLayer As ILayer
            Dim pFeatureLayer As IFeatureLayer2
            Dim pFClass As IFeatureClass
            Dim pFLayer As IFeatureLayer
            Dim pP As IPoint
            Dim pApp2 As IApplication

            If pApp Is Nothing Then
                pApp2 = GetHEMApp
                pMxDoc = CType(pApp2.Document, IMxDocument)
            Else
                pMxDoc = CType(pApp.Document, IMxDocument)
            End If
            pMap = pMxDoc.FocusMap
            pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            pEnumLyr = pMap.Layers(pUID, True)
            pEnumLyr.Reset()
            pLayer = pEnumLyr.Next

            Do Until pLayer Is Nothing
                If pLayer.Valid Then
                    pFeatureLayer = CType(pLayer, IFeatureLayer2)
                    pFClass = pFeatureLayer.FeatureClass
                    pID = CType(pFClass, IDataset)
                    Select Case UCase(pType)
                        Case "EVENT"
                            If UCase(pID.BrowseName) = UCase(pFCName) Then
                                pFLayer = pFeatureLayer
                                Return pFLayer
                            End If
                        Case "ROUTE"
                            If UCase(Right(pID.BrowseName, 8)) = UCase("FLOWLINE") Then
                                pFLayer = pFeatureLayer
                                Return pFLayer
                            End If
                        Case "NHDWATERBODY"
                            If UCase(Right(pID.BrowseName, 9)) = UCase("WATERBODY") Then
                                pFLayer = pFeatureLayer
                                Return pFLayer
                            End If
                        Case "NHDPOINT"
                            If UCase(Right(pID.BrowseName, 5)) = UCase("POINT") And InStr(UCase(pID.BrowseName), "NHD") > 0 Then
                                pFLayer = pFeatureLayer
                                Return pFLayer
                            End If
                    End Select
                End If
                pLayer = pEnumLyr.Next
            Loop

        Catch ex As COMException

            showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception

            showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        Finally
        End Try
    End Function
#End Region
#Region "Geometry"
    ''' <summary>
    ''' Projects pInPt onto the route identified by sRtID and reads the measure at the projected
    ''' spot. The measure may be rounded toward a route end, and the point is then rebuilt from that
    ''' measure with GetRouteGeom, keyed on the ReachCode field. Gives Nothing when the route
    ''' geometry cannot be found or a call fails.
    ''' </summary>
    Public Function GetRoundedPoint(ByVal pInPt As IPoint, ByVal pRtFC As IFeatureClass, ByVal sRtID As String) As IPoint

            Dim pLine As IPolyline
            Dim pProportion As Double
            Dim pDistance As Double
            Dim bRightSide As Boolean
            Dim pPoint As IPoint
            Dim pM As Double
        Try

            pLine = GetHEMRouteGeometry(sRtID, pRtFC)
            If pLine Is Nothing Then
                Return Nothing
            End If
            pPoint = New ESRI.ArcGIS.Geometry.PointClass
            ' esriNoExtension keeps the projected point on the route itself, so a click beyond an
            ' end lands on that end rather than on an extended line.
            pLine.QueryPointAndDistance(ESRI.ArcGIS.Geometry.esriSegmentExtension.esriNoExtension, pInPt, False, pPoint, pProportion, pDistance, bRightSide)

            pM = pPoint.M
            ' Rounding to 5 decimals first makes the end-snapping tests below see the same value
            ' that is used to rebuild the point.
            pM = Round(pM, 5)
            ' When RouteLocationRound is on, measures close to an end snap to it. For example,
            ' 98.7 becomes 100 and 1.5 becomes 0, while 0 stays 0 and 50.2 is unchanged. The upper
            ' band excludes 100 itself and the lower band excludes 0 itself.
            If RouteLocationRound Then
                If pM >= 98 And pM < 100 Then
                    pM = 100
                ElseIf pM <= 2 And pM > 0 Then
                    pM = 0
                End If
            End If

            Return GetRouteGeom(pRtFC, sRtID, "ReachCode", pM, -9999)

        Catch ex As COMException

            showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception

            showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        Finally
            ' Only the local references are cleared here; the caller's point object is not altered
            ' by this.
            pLine = Nothing
            pInPt = Nothing
        End Try
    End Function

#End Region
#Region "Other"


    ''' <summary>
    ''' Keeps the candidates whose Desc starts with "FROM", ignoring case. If none qualify, or an
    ''' error occurs and is logged, the original collection is returned unchanged, so the result is
    ''' never emptier than a non-empty input.
    ''' </summary>
    Public Function GetTopoftheDownCandidates(ByVal CandidateColl As Collection) As Collection

            Dim TopCandidateColl As Collection
        Try

            TopCandidateColl = New Collection
            Dim pCandidate As clsCandidate
            Dim pName As String
            Dim i As Integer
            For i = 1 To CandidateColl.Count
                pCandidate = CandidateColl.Item(i)
                pName = pCandidate.Desc
                Select Case UCase(Left(pName, 4))
                    Case "FROM"
                        TopCandidateColl.Add(pCandidate)
                End Select
            Next i
            If TopCandidateColl.Count > 0 Then
                Return TopCandidateColl
            Else
                Return CandidateColl
            End If
        Catch ex As COMException
            logError(ex)
            Return CandidateColl
        Catch ex As Exception

            logError(ex)
            Return CandidateColl
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Finds the candidates at the smallest straight-line X/Y distance from pTargetPoint and keeps
    ''' every candidate tied at exactly that distance. For distances 5, 3, 3 and 4 it returns the
    ''' second and third candidates. An empty input, or an error after logging, returns the input
    ''' collection itself.
    ''' </summary>
    Public Function GetClosestPointInCandidates(ByVal pTargetPoint As IPoint, ByVal CandidateColl As Collection) As Collection

            Dim MinimumCandidateColl As Collection
        Try

            MinimumCandidateColl = New Collection
            Dim pMinCandidate As clsCandidate = Nothing
            Dim pCandidate As clsCandidate
            Dim pPoint As IPoint
            Dim i As Integer
            Dim pDist As Double = 0
            Dim pDeltaY As Double
            Dim pDeltaX As Double
            Dim pDeltaYSq As Double
            Dim pDeltaXSq As Double
            Dim pSumOfSquares As Double
            Dim pLocalDist As Double

            Dim pCandidateColl As New Collection
            For i = 1 To CandidateColl.Count
                pCandidate = CandidateColl.Item(i)
                pPoint = pCandidate.Point
                pDeltaX = pTargetPoint.X - pPoint.X
                pDeltaY = pTargetPoint.Y - pPoint.Y
                pDeltaXSq = pDeltaX * pDeltaX
                pDeltaYSq = pDeltaY * pDeltaY
                pSumOfSquares = pDeltaXSq + pDeltaYSq
                pLocalDist = Sqrt(pSumOfSquares)

                ' The first candidate seeds the running minimum, so pDist starting at 0 never
                ' rejects anything.
                If pMinCandidate Is Nothing Then
                    pMinCandidate = pCandidate
                    pDist = pLocalDist
                    pCandidateColl.Add(pCandidate)
                Else
                    ' A strictly closer candidate discards the tie set gathered so far; ties are
                    ' kept only on exact floating-point equality.
                    If pLocalDist < pDist Then
                        pCandidateColl = New Collection
                        pCandidateColl.Add(pCandidate)
                        pMinCandidate = pCandidate
                        pDist = pLocalDist
                    ElseIf pLocalDist = pDist Then
                        pCandidateColl.Add(pCandidate)
                    End If
                End If
            Next i
            If pCandidateColl.Count > 0 Then
                Return pCandidateColl
            Else
                Return CandidateColl
            End If
        Catch ex As COMException
            logError(ex)
            Return CandidateColl
        Catch ex As Exception

            logError(ex)
            Return CandidateColl
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Builds a flag on the pFC route nearest pPoint within the tolerance dTol, with the marker
    ''' chosen by pType. A non-negative pInMeas supplies the measure; a negative one means the
    ''' measure comes from the candidate's position. Returns Nothing when no candidate is found, the
    ''' user picks none, the rounded point cannot be built, QC defers the choice, or an error
    ''' occurs.
    ''' </summary>
    Public Function MakeFlag(ByVal pFC As IFeatureClass, ByVal pPoint As IPoint, ByVal dTol As Double, ByVal pApp As IApplication, ByVal pType As Integer, ByVal pInMeas As Double) As IFlagDisplay

            Dim pMxdoc As IMxDocument
            Dim pFlag As IEdgeFlagDisplay
            Dim pEMFlag As clsEMFlag
            Dim pRouteFID As Long
            Dim pPct As Double
            Dim pSub As Long
            Dim pRouteID As String
            Dim pDocSym As IDocumentDefaultSymbols
            Dim pMKS As IMarkerSymbol
            Dim pEnv As IEnvelope
            Dim HEMFlagCandidates As New Collection
            Dim FlagFeature As IFeature
            Dim flagpoint As IPoint '(for midvertex measures)
            Dim FlagPointRD As IPoint '(for midvertex measures)
            Dim FoundCandidate As clsCandidate
            Dim pWS As IWorkspace
            Dim pDate As Date
            Dim i As Integer
        Try

            ' Publishing pApp into the shared GetHEMApp lets later TOC lookups that receive no
            ' application use this one.
            GetHEMApp = pApp
            pMxdoc = CType(pApp.Document, IMxDocument)
            pDocSym = CType(pApp.Document, IDocumentDefaultSymbols)
            pWS = RouteWorkspace

            ' The point's envelope is grown by dTol in X and Y as an absolute amount rather than a
            ' ratio, giving the search box for QueryCandidates.
            pEnv = pPoint.Envelope
            pEnv.Expand(dTol, dTol, False)
            QueryCandidates(pEnv, pFC, HEMFlagCandidates)

            If HEMFlagCandidates.Count = 0 Then
                Exit Function
            ElseIf HEMFlagCandidates.Count > 1 Then
                ' Filtering only happens when there are several candidates. EXPLICIT leaves all of
                ' them for the user. JUNCTION keeps Desc values starting "FROM" or "TO E", and
                ' NEAREST keeps those starting "NEAR". Each filter is applied only if it leaves at
                ' least one candidate.
                Select Case RouteLocationCandidateOpt
                    Case "EXPLICIT"
                    Case "JUNCTION" 'means "AT UP DOWN"
                        Dim pCandidateColl As New Collection  'do the for loop here.
                        Dim xName As String
                        For i = 1 To HEMFlagCandidates.Count
                            FoundCandidate = HEMFlagCandidates.Item(i)
                            xName = FoundCandidate.Desc
                            Select Case UCase(Left(xName, 4))
                                Case "FROM"
                                    pCandidateColl.Add(FoundCandidate)
                                Case "TO E"
                                    pCandidateColl.Add(FoundCandidate)
                            End Select
                        Next i
                        If pCandidateColl.Count > 0 Then
                            HEMFlagCandidates = pCandidateColl
                        End If
                    Case "NEAREST"
                        Dim pCandidateColl As New Collection  'do the for loop here.
                        Dim xName As String
                        For i = 1 To HEMFlagCandidates.Count
                            FoundCandidate = HEMFlagCandidates.Item(i)
                            xName = FoundCandidate.Desc
                            Select Case UCase(Left(xName, 4))
                                Case "NEAR"
                                    pCandidateColl.Add(FoundCandidate)
                            End Select
                        Next i
                        If pCandidateColl.Count > 0 Then
                            HEMFlagCandidates = pCandidateColl
                        End If
                    Case "SUPPRESS"
                        Select Case RouteLocationSuppMtd
                            ' CLOSEST keeps the nearest candidates first and breaks remaining ties
                            ' by preferring "FROM" ones; TOPOFDOWN applies the same two filters in
                            ' the reverse order.
                            Case "CLOSEST"
                                Dim CandidateColl As New Collection
                                CandidateColl = GetClosestPointInCandidates(pPoint, HEMFlagCandidates)
                                If CandidateColl.Count > 1 Then
                                    CandidateColl = GetTopoftheDownCandidates(CandidateColl)
                                End If
                                If CandidateColl.Count > 0 Then
                                    'flag vetoed.
                                    HEMFlagCandidates = CandidateColl
                                End If
                            Case "TOPOFDOWN"
                                'important:  get closest of the topofthedown candidates
                                'if that candidate is different than the rest, can veto it here.

                                Dim CandidateColl As New Collection
                                CandidateColl = GetTopoftheDownCandidates(HEMFlagCandidates)
                                If CandidateColl.Count > 1 Then
                                    CandidateColl = GetClosestPointInCandidates(pPoint, CandidateColl)
                                End If
                                If CandidateColl.Count > 0 Then
                                    HEMFlagCandidates = CandidateColl
                                End If

                            Case Else

                        End Select
                        ' This check applies only under SUPPRESS. With import QC on and no QC form
                        ' open, an unresolved choice returns Nothing instead of prompting.
                        If ImportQCIsOn And HEMFlagCandidates.Count > 1 And m_frmImportQC Is Nothing Then
                            Return Nothing
                        End If
                End Select
            End If
            ' Several survivors go to ChooseCandidate for a route pick; a single one is taken
            ' directly.
            If HEMFlagCandidates.Count > 1 Then
                FoundCandidate = ChooseCandidate(HEMFlagCandidates, "ROUTE", "")
            Else
                FoundCandidate = CType(HEMFlagCandidates.Item(1), clsCandidate)
            End If
            If FoundCandidate Is Nothing Then
                MsgBox("No candidate found.", MsgBoxStyle.Information, "HEM Tool Error")
                Exit Function
            End If
            FlagFeature = FoundCandidate.Feature

            ' The previous event line graphic is removed before the new flag is built.
            DeleteNHDLineElement(pMxdoc)
            pRouteFID = pFC.FindField("ReachCode")
            ' If the ReachCode field is missing or null on the feature, pRouteID stays Nothing and
            ' the route-based lookups below receive that.
            If pRouteFID > -1 Then
                If Not IsDBNull(FlagFeature.Value(pRouteFID)) Then
                    pRouteID = FlagFeature.Value(pRouteFID)
                End If
            End If

            pMKS = New SimpleMarkerSymbolClass
            pMKS = MakeMarkerSym(pType)

            flagpoint = New PointClass

            'get % if the measure is > 0 if it's -9999, or if its missing and replace with -9999
            If pInMeas < 0 Then 'value not passed into function
                ' With no measure passed, the sub-part, percentage and flag point come from the
                ' candidate point alone, with no route geometry given.
                QuerySubIDPercent(FlagFeature, FoundCandidate.Point, pSub, pPct, flagpoint, pInMeas, Nothing)
            Else
                Dim pRtGeom As IPolyline
                pRtGeom = GetHEMRouteGeometry(pRouteID, pFC)
                QuerySubIDPercent(FlagFeature, FoundCandidate.Point, pSub, pPct, flagpoint, pInMeas, pRtGeom)
                ' The stored M is the complement of the passed measure, so pInMeas 30 gives M 70.
                flagpoint.M = 100 - pInMeas
            End If

            'FlagPoint.X, FlagPoint.Y are x,y of correctly located point.
            FlagPointRD = GetRoundedPoint(flagpoint, FlagFeature.Class, pRouteID)

            ' Without a rounded point there is nothing to place, so no flag is returned.
            If FlagPointRD Is Nothing Then
                Return Nothing
            End If

            If pInMeas < 0 Then 'value not passed into function
                ' The second query recomputes the sub-part and percentage at the rounded point, so
                ' they describe where the flag is actually drawn.
                QuerySubIDPercent(FlagFeature, FlagPointRD, pSub, pPct, flagpoint, pInMeas, Nothing)
            Else
                Dim pRteGeom As IPolyline
                pRteGeom = GetHEMRouteGeometry(pRouteID, pFC)
                pInMeas = Round(pInMeas, 5)
                'QUERY PCT AT THE NON ROUNDED POINT IN ORDER TO USE ROUNDED RT M VALUE FOR FRACTION--
                QuerySubIDPercent(FlagFeature, FoundCandidate.Point, pSub, pPct, flagpoint, pInMeas, pRteGeom)
                flagpoint.M = 100 - pInMeas
            End If
            ' The flag geometry is the rounded point, while SubID and Percentage come from the
            ' second query above.
            pFlag = New clsEMFlag
            With pFlag
                .FeatureClassID = pFC.FeatureClassID
                .FID = FlagFeature.OID
                .Geometry = FlagPointRD '(choose rounded point or original flag point{modified for NHD})
                .SubID = pSub
                .Symbol = pMKS
            End With

            pEMFlag = CType(pFlag, clsEMFlag)
            pRouteFID = pFC.FindField("ReachCode")
            pEMFlag.Route = pRouteID
            ' The reach date is looked up in the shared RouteWorkspace by the same reach code
            ' stored on the flag.
            pDate = GetReachSMDate(pWS, pRouteID)
            If IsDate(pDate) Then
                pEMFlag.ReachSMDate = pDate
            End If

            ' Percentage is assigned last, after the clsEMFlag-specific route fields are set on
            ' the same object.
            pFlag.Percentage = pPct
            Return pFlag
        Catch ex As COMException

            showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception

            showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        Finally
        End Try
    End Function

#End Region
#End Region

    ''' <summary>
    ''' Scans the focus map's graphics for a line element named NHD_EVENT_ELEMENT and deletes the
    ''' first one found. Then it refreshes the graphics phase over the envelope of the last line
    ''' element seen. If there are no line elements, that envelope stays Nothing. Errors are shown
    ''' to the user and otherwise ignored.
    ''' </summary>
    Private Sub DeleteNHDLineElement(ByVal pMxDoc As IMxDocument)
        Dim pGraphics As IGraphicsContainer
        Dim pElement As IElement
        Dim pEProps As IElementProperties
        Dim pEnv As IEnvelope = Nothing
        Dim pMap As IMap
        Try

            pMap = pMxDoc.FocusMap
            pGraphics = CType(pMap, IGraphicsContainer)
            pGraphics.Reset()
            pElement = pGraphics.Next
            Do Until pElement Is Nothing
                If TypeOf pElement Is LineElement Then
                    pEProps = CType(pElement, IElementProperties)
                    ' The envelope is taken before the name test, so it may belong to a
                    ' non-matching line element when none is deleted.
                    pEnv = pElement.Geometry.Envelope
                    If pEProps.Name = "NHD_EVENT_ELEMENT" Then
                        pGraphics.DeleteElement(pElement)

                        ' Only the first matching element is removed; later elements with the same
                        ' name stay.
                        Exit Do
                    End If
                End If
                pElement = pGraphics.Next
            Loop
            'refresh part of the envelope
            pMxDoc.ActiveView.PartialRefresh(ESRI.ArcGIS.Carto.esriViewDrawPhase.esriViewGraphics, Nothing, pEnv)
        Catch ex As COMException

            showErrorMessage(True, ex, "COM Error.")

            Return
        Catch ex As Exception

            showErrorMessage(True, ex, "HEM Error")

            Return
        Finally

        End Try
    End Sub
End Module
