' Finds candidate snap points on features near a search geometry, lets the user pick among
' candidates in a frmCandidates dialog, and builds small geometry and symbol helpers.
' QueryCandidates adds clsCandidate items, built by MakeCandidate, to a caller-supplied
' collection. ChooseCandidate and ChooseCandidates take such collections and either act at once
' when there is a single candidate or show the dialog modally. They then read the choice back from
' the module-level fields m_Candidate, m_CandidateEvtSelect or m_MultiSelColl. QuerySubIDPercent
' turns a point or a percent measure into a network edge sub-ID and a fractional position along
' that edge.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geodatabase

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.NetworkAnalysis
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.GeoDatabaseUI

Partial Module mdlShared

    ''' <summary>
    ''' Finds the edge element under pPoint and returns its sub-ID in lSubID and the position along
    ''' that edge, as a 0..1 ratio, in dPercent. pOutPoint is passed ByVal, so the caller must
    ''' supply an existing point object for the query calls to fill. pRtGeom is used only when
    ''' pInMeas is zero or more. On any exception an error message is shown and lSubID, dPercent and
    ''' pOutPoint keep whatever values they had reached.
    ''' </summary>
    Private Sub QuerySubIDPercent(ByVal pNF As INetworkFeature, _
                               ByVal pPoint As IPoint, ByRef lSubID As Long, ByRef dPercent As Double, _
                               ByVal pOutPoint As IPoint, ByVal pInMeas As Double, Optional ByVal pRtGeom As IPolyline = Nothing)
        Try

            Dim lEID As Long
            Dim pCEF As IComplexEdgeFeature
            Dim pCNF As IComplexNetworkFeature
            Dim pEF As IEdgeFeature
            Dim pElem As INetElements
            Dim pLine As IPolyline
            Dim pNF2 As INetworkFeature
            Dim pRight As Boolean
            Dim pSEF As ISimpleEdgeFeature
            Dim pSNF As ISimpleNetworkFeature
            Dim pClosestPt As IPoint
            Dim dDist As Double
            Dim lOID As Long, lClassID As Long

            ' A complex edge feature can hold several edge elements, so the one nearest pPoint is
            ' looked up; a simple edge has exactly one EID.
            If TypeOf pNF Is IComplexNetworkFeature Then
                pCNF = pNF
                lEID = pCNF.FindEdgeEID(pPoint)
            Else
                pSNF = pNF
                pSEF = pSNF
                lEID = pSEF.EID
            End If

            pNF2 = pNF
            pElem = pNF2.GeometricNetwork.Network
            ' QueryIDs decodes the EID into class ID, object ID and sub-ID; only lSubID is used
            ' afterwards, to pick the sub-edge geometry below.
            pElem.QueryIDs(lEID, esriElementType.esriETEdge, lClassID, lOID, lSubID)

            ' pCEF or pEF is assigned only in the branch that matches the feature type, and the
            ' later geometry lookup relies on that same test to use the correct one.
            If TypeOf pNF Is IComplexNetworkFeature Then
                pCEF = pNF
                pLine = pCEF.GeometryForEID(lEID)
            Else
                pEF = pNF
                pLine = pEF.GeometryForEdgeElement(lSubID)
            End If
            ' A negative pInMeas means that no measure was given. In that case pPoint is projected
            ' straight onto the edge, and the projected point and its ratio along the edge come
            ' back through pOutPoint and dPercent.
            If pInMeas < 0 Then
                pLine.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pPoint, True, pOutPoint, dPercent, dDist, pRight)
            Else
                ' With a measure, pInMeas is a percent along pRtGeom, not along the edge. For
                ' example, 25 becomes 0.25, and pOutPoint is set to the point a quarter of the way
                ' along pRtGeom.
                pLine = pRtGeom
                pClosestPt = New PointClass
                pLine.QueryPoint(esriSegmentExtension.esriNoExtension, pInMeas / 100, True, pOutPoint)
                ' The edge geometry is fetched again because pLine was replaced by pRtGeom.
                ' pOutPoint is then projected onto the edge, so dPercent ends up relative to the
                ' edge rather than to the route. pClosestPt only receives the discarded projected
                ' point.
                If TypeOf pNF Is IComplexNetworkFeature Then pLine = pCEF.GeometryForEID(lEID) Else pLine = pEF.GeometryForEdgeElement(lSubID)
                pLine.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pOutPoint, True, pClosestPt, dPercent, dDist, pRight)

            End If

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Lets the user choose several candidates for a multi-feature event operation and returns the
    ''' chosen collection, or Nothing if the dialog is cancelled, the type is not recognised, or an
    ''' error occurs. EVENT_DELETE and EVENT_COPY with a single candidate skip the dialog, carry out
    ''' the operation directly and return the input collection.
    ''' </summary>
    Public Function ChooseCandidates(ByVal cCandColl As Collection, ByVal ptype As String, Optional ByVal pCurrTarget As String = "") As Collection
        Dim frmC As frmCandidates, pPntEv As PointEvents, pPntEv2 As PointEvents

        Try

            frmC = New frmCandidates
            ' m_MultiSelColl is reset before any dialog opens, so a selection left over from an
            ' earlier call can never be returned as this call's result.
            m_MultiSelColl = New Collection

            ' Each dialog branch follows the same pattern: configure the form, call LoadList after
            ' m_Coll is set, then call ShowDialog. Because ShowDialog blocks, m_bOK and
            ' m_MultiSelColl are read only after the form closes.
            If ptype = "EVENT_MERGE" Then
                With frmC
                    .lstCandidates.SelectionMode = SelectionMode.MultiExtended
                    .CandidateType = ptype
                    .CurrentTarget = pCurrTarget
                    .Top = 0
                    .Left = 0
                    .Text = "Select Two Events"
                    .cmdOK.Text = "Merge"
                    .lblCandidates.Text = "Select Two Event Features to Merge."
                    .m_Coll = cCandColl
                    .LoadList()
                    .ShowDialog()
                    If .m_bOK = True Then
                        ' Returning here is safe for the form, because the Finally block still
                        ' disposes frmC on every Exit Function.
                        ChooseCandidates = m_MultiSelColl
                        Exit Function
                    End If
                End With
            ElseIf ptype = "EVENT_DELETE" Then
                ' Only one event exists, so there is nothing to choose and the delete runs at once
                ' on the whole collection.
                If cCandColl.Count = 1 Then
                    pPntEv = New PointEvents
                    pPntEv.DeleteEventMultiple(GetHEMApp, cCandColl)
                    ChooseCandidates = cCandColl
                    Exit Function
                Else
                    With frmC
                        .lstCandidates.SelectionMode = SelectionMode.MultiExtended
                        .CandidateType = ptype
                        .Top = 0
                        .Left = 0
                        .Text = "Select Events"
                        .lblCandidates.Text = "Select Events to Delete."
                        .m_Coll = cCandColl
                        .cmdOK.Text = "Delete"
                        .LoadList()
                        .ShowDialog()
                        If .m_bOK = True Then
                            ChooseCandidates = m_MultiSelColl
                            Exit Function
                        End If
                    End With
                End If

            ElseIf ptype = "EVENT_COPY" Then
                ' The copy shortcut passes pCurrTarget as the destination; in the dialog path the
                ' same value travels through the form's CurrentTarget.
                If cCandColl.Count = 1 Then
                    pPntEv2 = New PointEvents
                    pPntEv2.CopyEventMultiple(pCurrTarget, cCandColl, GetHEMApp)
                    ChooseCandidates = cCandColl
                    Exit Function
                Else
                    With frmC
                        .lstCandidates.SelectionMode = SelectionMode.MultiExtended
                        .CurrentTarget = pCurrTarget
                        .CandidateType = ptype
                        .Top = 0
                        .Left = 0
                        .Text = "Select Events"
                        .lblCandidates.Text = "Select Events to Copy."
                        .m_Coll = cCandColl
                        .cmdOK.Text = "Copy"
                        .LoadList()
                        .ShowDialog()
                        If .m_bOK = True Then
                            ChooseCandidates = m_MultiSelColl
                            Exit Function
                        End If
                    End With
                End If


            ElseIf ptype = "CREATE_LINE" Then
                With frmC
                    .lstCandidates.SelectionMode = SelectionMode.MultiExtended
                    .CurrentTarget = pCurrTarget
                    .CandidateType = ptype
                    .Top = 0
                    .Left = 0
                    .Text = "Select Flowlines"
                    .lblCandidates.Text = "Select Flowlines to Create Events."
                    .m_Coll = cCandColl
                    .cmdOK.Text = "Create"
                    .LoadList()
                    .ShowDialog()
                    If .m_bOK = True Then
                        ChooseCandidates = m_MultiSelColl
                        Exit Function
                    End If
                End With

            ElseIf ptype = "CREATE_POINT" Then
                With frmC
                    .lstCandidates.SelectionMode = SelectionMode.MultiExtended
                    .CurrentTarget = pCurrTarget
                    .CandidateType = ptype
                    .Top = 0
                    .Left = 0
                    .Text = "Select NHD Points"
                    .lblCandidates.Text = "Select NHD Points to Create Events."
                    .m_Coll = cCandColl
                    .cmdOK.Text = "Create"
                    .LoadList()
                    .ShowDialog()
                    If .m_bOK = True Then
                        ChooseCandidates = m_MultiSelColl
                        Exit Function
                    End If
                End With
            End If

            ' Reached on cancel or when ptype matches no branch. Setting frmC to Nothing after
            ' Dispose stops the Finally block from disposing it a second time.
            frmC.Dispose()
            frmC = Nothing
            ChooseCandidates = Nothing

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            ChooseCandidates = Nothing
            Exit Function
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            ChooseCandidates = Nothing
            Exit Function
        Finally
            If frmC IsNot Nothing Then frmC.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Resolves a single candidate for route snapping or single-event operations. The result comes
    ''' from m_Candidate for ROUTE and area events and from m_CandidateEvtSelect for the other event
    ''' types. A cancelled dialog or an unmatched pType leaves the return value unassigned, so the
    ''' function returns Nothing.
    ''' </summary>
    Public Function ChooseCandidate(ByVal cCandidates As Collection, ByVal pType As String, Optional ByVal pCurrTarget As String = "") As clsCandidate
        Dim frmC As frmCandidates
        Dim pPEv As PointEvents
        Try

            frmC = New frmCandidates

            If pType = "ROUTE" Then
                With frmC
                    .CandidateType = pType
                    .Top = 0
                    .Left = 0
                    .Text = "Select Route Location"
                    .m_Coll = cCandidates
                    .lblCandidates.Text = "More than one feature is within the search tolerance. Please select which geometry you would like the input point to snap to."
                    .LoadList()
                    .ShowDialog()
                    If .m_bOK = True Then
                        ChooseCandidate = m_Candidate
                        Exit Function
                    End If
                End With

            ElseIf Left(pType, 10) = "EVENT_AREA" Then
                ' With one waterbody there is no choice to make. ENTIRE creates the area event
                ' immediately, while PARTIAL only records and returns the candidate for the caller
                ' to continue with.
                If pType = "EVENT_AREA_ENTIRE" And cCandidates.Count = 1 Then
                    m_Candidate = cCandidates.Item(1)
                    pPEv = New PointEvents
                    pPEv.CreateEntireAreaEvent(GetHEMApp, pCurrTarget)
                    ChooseCandidate = m_Candidate
                    Exit Function
                ElseIf pType = "EVENT_AREA_PARTIAL" And cCandidates.Count = 1 Then
                    m_Candidate = cCandidates.Item(1)
                    ChooseCandidate = m_Candidate
                    Exit Function
                End If
                With frmC
                    ' Only the whole-area case lets the user pick several waterbodies; the partial
                    ' case keeps the list's default selection mode.
                    If pType = "EVENT_AREA_ENTIRE" Then
                        .lstCandidates.SelectionMode = SelectionMode.MultiExtended
                    End If
                    .CandidateType = pType
                    .CurrentTarget = pCurrTarget
                    .Top = 0
                    .Left = 0
                    .Text = "Select Waterbody"
                    .lblCandidates.Text = "Select Waterbody to create Area Event."
                    .m_Coll = cCandidates
                    .cmdOK.Text = "Create"
                    .LoadList()
                    .ShowDialog()
                    If .m_bOK = True Then
                        ChooseCandidate = m_Candidate
                        Exit Function
                    Else
                        ' A cancelled waterbody choice clears the module flag ChangeWaterbody
                        ' before falling through to return Nothing.
                        ChangeWaterbody = False
                    End If
                End With
            ElseIf pType = "EVENT" Then
                With frmC
                    .CandidateType = pType
                    .Top = 0
                    .Left = 0
                    .Text = "Select Event"
                    .lblCandidates.Text = "More than one feature is within the search tolerance. Please select event geometry."
                    .m_Coll = cCandidates
                    .LoadList()
                    .ShowDialog()
                    If .m_bOK = True Then
                        ChooseCandidate = m_CandidateEvtSelect
                        Exit Function
                    End If
                End With
            ElseIf pType = "EVENT_UPDATE_AREA" Then
                If cCandidates.Count = 1 Then
                    m_CandidateEvtSelect = cCandidates.Item(1)
                    ' Unless the option allowing null reaches is on, an event whose Route is empty
                    ' or all spaces is refused, and the function exits returning Nothing with no
                    ' flash or update.
                    If AllowNullBlankReach = False Then
                        If Trim(m_CandidateEvtSelect.Route) = "" Then
                            MsgBox("Null or Blank values for Reachcode are not permitted." & vbCr & "Use Edit 'Tools>Options' to adjust Area Event validation rules.", vbInformation, "HEM: Area Events")
                            Exit Function
                        End If
                    End If
                    ' The single event is flashed, marked as selected through SelEventComplete,
                    ' and updated at once. In the dialog path this method itself performs neither
                    ' the reach check nor the update.
                    Flash(m_CandidateEvtSelect.Feature.ShapeCopy, 3, 100)
                    SelEventComplete = True
                    UpdateAreaEvent()
                    ChooseCandidate = m_CandidateEvtSelect
                    Exit Function

                Else
                    With frmC
                        .CandidateType = pType
                        .Top = 0
                        .Left = 0
                        .Text = "Select Event"
                        .cmdOK.Text = "Update"
                        .lblCandidates.Text = "Select Event Feature to Update."
                        .m_Coll = cCandidates
                        .LoadList()
                        .ShowDialog()
                        If .m_bOK = True Then
                            ChooseCandidate = m_CandidateEvtSelect
                            Exit Function
                        End If
                    End With
                End If

            ElseIf pType = "EVENT_UPDATE" Then
                ' EVENT_UPDATE and EVENT_SPLIT differ from EVENT_UPDATE_AREA in that a single
                ' candidate is only flashed and flagged here; no validation or update is run.
                If cCandidates.Count = 1 Then
                    m_CandidateEvtSelect = cCandidates.Item(1)
                    Flash(m_CandidateEvtSelect.Feature.ShapeCopy, 3, 100)
                    SelEventComplete = True
                    ChooseCandidate = m_CandidateEvtSelect
                    Exit Function

                Else
                    With frmC
                        .CandidateType = pType
                        .Top = 0
                        .Left = 0
                        .Text = "Select Event"
                        .cmdOK.Text = "Update"
                        .lblCandidates.Text = "Select Event Feature to Update."
                        .m_Coll = cCandidates
                        .LoadList()
                        .ShowDialog()
                        If .m_bOK = True Then
                            ChooseCandidate = m_CandidateEvtSelect
                            Exit Function
                        End If
                    End With
                End If

            ElseIf pType = "EVENT_SPLIT" Then
                If cCandidates.Count = 1 Then
                    m_CandidateEvtSelect = cCandidates.Item(1)
                    Flash(m_CandidateEvtSelect.Feature.ShapeCopy, 3, 100)
                    SelEventComplete = True
                    ChooseCandidate = m_CandidateEvtSelect
                    Exit Function

                Else
                    With frmC
                        .CandidateType = pType
                        .Top = 0
                        .Left = 0
                        .Text = "Select Event"
                        .cmdOK.Text = "Split"
                        .lblCandidates.Text = "Select Event Feature to Split."
                        .m_Coll = cCandidates
                        .LoadList()
                        .ShowDialog()
                        If .m_bOK = True Then
                            ChooseCandidate = m_CandidateEvtSelect
                            Exit Function
                        End If
                    End With
                End If

            End If

            frmC.Dispose()
            frmC = Nothing

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            ChooseCandidate = Nothing
            Exit Function
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            ChooseCandidate = Nothing
            Exit Function
        Finally
            If frmC IsNot Nothing Then frmC.Dispose()

        End Try
    End Function

    ''' <summary>
    ''' Adds to c up to three candidates for each feature of pFC that intersects pGeom: its FROM end
    ''' and TO end, when those points touch pGeom, and, for flowline classes only, the point on the
    ''' line nearest the centre of pGeom. If either of the required NHD fields is missing, a message
    ''' is shown and nothing is added. For example, a search polygon covering only the FROM end of
    ''' one flowline adds two candidates, FROM and nearest.
    ''' </summary>
    Public Sub QueryCandidates(ByVal pGeom As IGeometry, ByVal pFC As IFeatureClass, ByVal c As Collection)
        Dim lIndex As Long, lperm As Long, pDataset As IDataset
        Dim pFCurs As IFeatureCursor
        Dim pRT As String
        Try

            pDataset = pFC
            lIndex = pFC.FindField("ReachCode")

            ' FindField returns -1 for a missing field; both indexes are needed to build the
            ' candidate descriptions.
            If lIndex = -1 Then
                MsgBox("ReachCode field not found on " & pDataset.BrowseName, vbInformation, _
                                 "HEM Tools Error")
                Exit Sub
            End If

            lperm = pFC.FindField("Permanent_Identifier")
            If lperm = -1 Then
                MsgBox("Permanent Identifier field not found on " & pDataset.BrowseName & vbCrLf & _
                                "Verify you are using NHD data in version 2.0 format.", vbInformation, _
                                 "HEM Tools Error")
                Exit Sub
            End If

            Dim pSpFilt As ISpatialFilter
            pSpFilt = New SpatialFilter
            pSpFilt.Geometry = pGeom
            pSpFilt.GeometryField = pFC.ShapeFieldName
            pSpFilt.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            ' The cursor is non-recycling (False), so each feature it returns is a separate
            ' object. That matters because every candidate keeps a reference to its feature after
            ' the loop moves on.
            pFCurs = pFC.Search(pSpFilt, False)

            Dim pFeat As IFeature
            Dim pPolyLine As IPolyline
            Dim pRO As IRelationalOperator

            pFeat = pFCurs.NextFeature
            ' pGeom is used through IRelationalOperator so that each endpoint can be tested
            ' against the search shape; an endpoint only touching its boundary still counts,
            ' because it is not disjoint.
            pRO = pGeom

            pRT = pFC.AliasName
            Do Until pFeat Is Nothing
                pRT = pRT & vbCrLf & pFeat.Value(lIndex)
                ' ShapeCopy is simplified so that Simplify works on a copy and never alters the
                ' stored feature geometry. The cast to IPolyline assumes the class holds line
                ' features.
                pPolyLine = pFeat.ShapeCopy
                Simplify(pPolyLine)

                If Not pRO.Disjoint(pPolyLine.FromPoint) Then
                    Call c.Add(MakeCandidate(pPolyLine.FromPoint, _
                                                  "FROM end of Reachcode = " & pFeat.Value(lIndex) _
                                                  & "  Permanent_Identifier = " & pFeat.Value(lperm) _
                                                 , pFeat))
                End If
                If Not pRO.Disjoint(pPolyLine.ToPoint) Then
                    Call c.Add(MakeCandidate(pPolyLine.ToPoint, "TO end of Reachcode =  " & pFeat.Value(lIndex) _
                                                    & "  Permanent_Identifier = " & pFeat.Value(lperm) _
                                                    , pFeat))
                End If
                ' The case-insensitive suffix test on the dataset name decides whether the extra
                ' nearest-point candidate is added; other classes get endpoint candidates only.
                If UCase(Right(pDataset.BrowseName, 8)) = "FLOWLINE" Then
                    Dim dDist As Double, dDist2 As Double, bRight As Boolean, pPt As IPoint
                    pPt = New Point
                    ' The point on the polyline closest to the centroid of pGeom is written into
                    ' pPt. The distance outputs and side flag are not used.
                    pPolyLine.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, GetCentroid(pGeom), False, pPt, dDist, dDist2, bRight)
                    Call c.Add(MakeCandidate(pPt, "Nearest point on Reachcode =  " & pFeat.Value(lIndex) _
                                                   & "  Permanent_Identifier = " & pFeat.Value(lperm) _
                                                   , pFeat))
                End If
                pFeat = pFCurs.NextFeature
            Loop

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        Finally
            ' The cursor reference is dropped and a collection forced so that its COM wrapper is
            ' released promptly rather than at some later, unpredictable collection.
            pFCurs = Nothing
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Packs a description, its own copy of the point (made through Clone) and the source feature
    ''' into a clsCandidate. On failure it shows an error and returns Nothing.
    ''' </summary>
    Private Function MakeCandidate(ByVal pPoint As IPoint, ByVal sDesc As String, ByVal pFeat As IFeature) As clsCandidate
        Try
            MakeCandidate = New clsCandidate
            MakeCandidate.Desc = sDesc
            MakeCandidate.Point = Clone(pPoint)
            MakeCandidate.Feature = pFeat
            Exit Function

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            MakeCandidate = Nothing
            Exit Function
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            MakeCandidate = Nothing
            Exit Function
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Returns a copy made through IClone, or Nothing after showing an error. Callers use it so
    ''' that a stored point does not share its object with the geometry it came from.
    ''' </summary>
    Public Function Clone(ByVal pClone As IClone) As IClone
        Try

            Clone = pClone.Clone

            Exit Function

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            Clone = Nothing
            Exit Function
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Clone = Nothing
            Exit Function
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Simplifies the geometry in place. Setting IsKnownSimple_2 to False first makes Simplify run
    ''' even when the geometry is already flagged as simple.
    ''' </summary>
    Public Sub Simplify(ByVal pTopoOp2 As ITopologicalOperator2)
        Try
            pTopoOp2.IsKnownSimple_2 = False
            pTopoOp2.Simplify()
            Exit Sub

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Builds a fill symbol whose colour comes from MakeColor, so a negative lRGB gives a random
    ''' fill, outlined by a 1-wide line of colour value 255. In the packed IRgbColor form, with red
    ''' in the low byte, that value is pure red.
    ''' </summary>
    Public Function MakeFillSym(ByVal lRGB As Long) As ISimpleFillSymbol
        Try
            MakeFillSym = New SimpleFillSymbol
            MakeFillSym.Color = MakeColor(lRGB)
            MakeFillSym.Outline = MakeLineSym(255, 1)
            Exit Function

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            MakeFillSym = Nothing
            Exit Function
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            MakeFillSym = Nothing
            Exit Function
        Finally

        End Try

    End Function

    Public Function MakeLineSym(ByVal lRGB As Long, ByVal dWidth As Double) As ISimpleLineSymbol
        Try
            MakeLineSym = New SimpleLineSymbol
            MakeLineSym.Color = MakeColor(lRGB)
            MakeLineSym.Width = dWidth
            Exit Function

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            MakeLineSym = Nothing
            Exit Function
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            MakeLineSym = Nothing
            Exit Function
        Finally

        End Try

    End Function

    ''' <summary>
    ''' A negative lRGB gives a random colour: Rnd lies in [0,1), so each channel falls between 0
    ''' and 255 after conversion. Otherwise lRGB is used as the packed RGB value. For example, -1
    ''' gives a random colour, while 255 gives red.
    ''' </summary>
    Public Function MakeColor(ByVal lRGB As Long) As IRgbColor
        Try
            MakeColor = New RgbColor
            If lRGB < 0 Then
                MakeColor.Red = Rnd() * 255
                MakeColor.Green = Rnd() * 255
                MakeColor.Blue = Rnd() * 255
            Else
                MakeColor.RGB = lRGB
            End If
            Exit Function

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
            MakeColor = Nothing
            Exit Function
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            MakeColor = Nothing
            Exit Function
        Finally

        End Try
    End Function


End Module
