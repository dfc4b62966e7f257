Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.GeoDatabaseUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Location
Imports ESRI.ArcGIS.NetworkAnalysis

'This module holds various functions and subroutines used by DORDEZO


Partial Module mdlShared


#Region "Subs and Functions"
    'This Sub populates the geometry of each link.  This involves taking the link's EdgeEID
    'and fudging it using flags placed at junctions and traversing the network edges.
    Public Sub CalcGeometries(ByVal pLinkColl As Collection, ByVal pNAExt As INetworkAnalysisExt)
        Try

            Dim i As Long
            Dim lEID As Long
            Dim X As Double
            Dim Y As Double
            Dim pLink As clsLink
            Dim pPolyline As IPolyline6
            Dim pSplit As IPolyline
            Dim pEIDColl As New Collection
            Dim pFlags As INetworkAnalysisExtFlags
            Dim pFromFlag As IEdgeFlagDisplay
            Dim pToFlag As IEdgeFlagDisplay

            'CAST THE PNETANEXT BECAUSE WE HAVE TO
            pFlags = pNAExt
            'TRAVERSE THE LINK COLLECTION AND SHAVE OFF SEGMENTS BASED ON THE NETWORK FLAGS
            For i = 1 To pLinkColl.Count
                pLink = pLinkColl.Item(i)
                'PNETANEXT.CURRENTNETWORK.GEOMETRYFOREDGEEID() IS IPOLYLINE6 in VB
                pPolyline = pNAExt.CurrentNetwork.GeometryForEdgeEID(pLink.EdgeEID)

                If Not pPolyline Is Nothing Then 'IF WE HAVE A POLYLINE
                    ' These are reset for every link so one link's flags don't carry over to the
                    ' next. A range of 0 to 1 means the whole edge.
                    X = 0.0#
                    Y = 1.0#
                    pFromFlag = Nothing

                    'IF THE FROMVALENCE IS NOT > 1 THEN WE HAVE A SPLIT TO MAKE
                    If pLink.FromValence = 0 Then
                        ' FindFlag returns the smallest-percentage flag for the from end and the
                        ' largest for the to end, so when both ends are searched X is never
                        ' greater than Y.
                        pFromFlag = FindFlag(pFlags, pLink, True)
                        If Not pFromFlag Is Nothing Then X = pFromFlag.Percentage
                    End If

                    pToFlag = Nothing
                    'IF THE TOVALENCE IS NOT > 1 THEN WE HAVE A SPLIT TO MAKE
                    If pLink.ToValence = 0 Then
                        pToFlag = FindFlag(pFlags, pLink, False)
                        If Not pToFlag Is Nothing Then Y = pToFlag.Percentage
                    End If

                    'GET THE SEGMENT DEFINED BY THE FROM AND TO FLAG POINTS ALONG BUT NOT IF 
                    pSplit = New Polyline
                    ' X and Y are ratios of the edge length, so GetSubcurve keeps the part between
                    ' them. With flags at 0.25 and 0.75 on a 200 m edge, the link keeps the middle
                    ' 100 m. When no flag applies, X stays 0 and Y stays 1, the whole edge is
                    ' kept, and the link is still marked not fudged.
                    If X <> Y Then
                        'WE GOT TWO FLAGS TALKING ABOUT THE SAME SPLIT
                        pPolyline.GetSubcurve(X, Y, True, pSplit)
                        'MAKE THIS LINK 'NOT FUDGED'
                        pLink.GeometryFudged = False
                    Else
                        ' X equals Y only when both ends resolve to the same ratio, for example
                        ' when one flag is the only match for both ends. The link then gets a
                        ' sliver of one millionth of the edge and is marked fudged. The sliver is
                        ' taken from the start when the ratio is 0 and from the end otherwise.
                        If X = 0 Then 'WE ONLY HAVE A TO FLAG BUT NEED TO SPLIT ON THE FROM END
                            pPolyline.GetSubcurve(0.0#, 0.000001, True, pSplit)
                        Else 'WE ONLY HAVE A FROM FLAG BUT NEED TO SPLIT ON THE TO END
                            pPolyline.GetSubcurve(0.999999, 1.0#, True, pSplit)
                        End If
                        'MAKE THIS LINK 'FUDGED'
                        pLink.GeometryFudged = True
                    End If
                    'ASSIGN THE POLYLINE TO THE LINK
                    pLink.Polyline = pSplit
                Else
                    'PSPLIT IS NOTHING BECAUSE WE HAVE A GEOMETRY LOOP
                    'MAKE A COLLECTION OF EIDS TO REMOVE FROM OUR LINK COLLECTION
                    pEIDColl.Add(pLink.EdgeEID)
                End If ' If not pPolyline is nothing then
            Next

            'IF WE GOT EDGE EIDS IN OUR COLLECTION THEN WE NEED TO REMOVE THEM FROM THE LINK COLLECTION
            If pEIDColl.Count > 0 Then
                ' The count is of collected EIDs, so an edge that appears twice in pLinkColl is
                ' counted twice.
                MsgBox(pEIDColl.Count & " loops encountered" & vbNewLine & "they will not be included in the results")
                For i = 1 To pEIDColl.Count
                    lEID = pEIDColl.Item(i)
                    ' Every link with this EID is removed, not just the first. Walking backwards
                    ' keeps the remaining indexes valid after each Remove.
                    For j As Integer = pLinkColl.Count To 1 Step -1
                        pLink = pLinkColl.Item(j)
                        If pLink.EdgeEID = lEID Then
                            pLinkColl.Remove(j)
                        End If
                    Next
                Next
            End If
            'REMOVE ALL PEANUTS OR PLINKS WITH NO GEOMETRY (IE PPOLYLINE IS NOTHING)
            For j As Integer = pLinkColl.Count To 1 Step -1
                pLink = pLinkColl.Item(j)
                ' This must run after the loop removal above. Links whose edge geometry was
                ' Nothing never received a Polyline, and reading IsEmpty on them would fail.
                If pLink.Polyline.IsEmpty Then
                    pLinkColl.Remove(j)
                End If
            Next

            Exit Sub

        Catch ex As COMException
            ' Errors are reported and not passed on, so the caller may get a collection that is
            ' only partly trimmed and pruned.
            showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        Finally

        End Try
    End Sub

    'This function takes as its arguments the NetworWorkAnalysesExtension Flags collection, 
    'an HEM link object, and a boolean.  It uses these to search for a flag matching the link
    ' that was fudged using the network analyst.  The Flags collection may contain many flags 
    'and may contain multiple flags associated with a link, these conditions are addressed in the
    'search.
    Public Function FindFlag(ByVal pFlags As INetworkAnalysisExtFlags, ByVal pLink As clsLink, ByVal bFrom As Boolean) As IFlagDisplay
        Try

            Dim i As Long
            Dim pFlag As IFlagDisplay
            Dim pFoundFlag As IEdgeFlagDisplay

            'LOOP THROUGH THE FLAGS COLLECTION AND LOOK FOR A FLAG MATCHING THE PLINK, THEN
            'RETURN THE FLAG WITH THE BIGGER OR SMALLER VALUE ACCORDING TO BFROM PARAM
            For i = 0 To pFlags.EdgeFlagCount - 1
                ' A flag matches a link only when class ID, OID and SubID all agree. If no flag
                ' matches, the function returns Nothing.
                pFlag = pFlags.EdgeFlag(i)
                If pFlag.FeatureClassID = pLink.ClassID And _
                    pFlag.FID = pLink.OID And _
                    pFlag.SubID = pLink.SubID Then

                    If Not pFoundFlag Is Nothing Then
                        If bFrom Then
                            ' Percentage is read through pFlags.EdgeFlag(i) because IFlagDisplay
                            ' does not expose it. On equal percentages the first matching flag is
                            ' kept.
                            If pFoundFlag.Percentage > pFlags.EdgeFlag(i).Percentage Then
                                pFoundFlag = pFlag
                            End If
                        Else
                            If pFoundFlag.Percentage < pFlags.EdgeFlag(i).Percentage Then
                                pFoundFlag = pFlag
                            End If
                        End If
                    Else
                        pFoundFlag = pFlag
                    End If
                End If
            Next
            'RETURN THE FOUND FLAG
            FindFlag = pFoundFlag

            Exit Function

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            FindFlag = Nothing
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            FindFlag = Nothing
        End Try
    End Function

    'This sub attaches the feature to each link in the link collection based on the
    'OID and class ID so it can be used in later routines to calculate length and print feature
    'attributes to the table
    Public Sub CalcFeatures(ByVal pLinkColl As Collection, ByVal pFCC As IFeatureClassContainer)
        Try

            Dim i As Integer
            Dim pFC As IFeatureClass
            Dim pFeat As IFeature
            Dim pLink As clsLink

            'TRAVERSE THE LINK COLLECTION AND FOR EACH LINK, GET THE FEATURE CLASS BY
            'CLASS ID AND THE FEATURE BY OID AND ADD THE FULL FEATURE TO THE LINK'S COLLECTION
            For i = 1 To pLinkColl.Count
                pLink = pLinkColl.Item(i)
                pFC = pFCC.ClassByID(pLink.ClassID)
                ' GetFeature raises an error for an OID that no longer exists. The loop then
                ' stops, and the links after that one get no Feature, which CalcNHD needs.
                pFeat = pFC.GetFeature(pLink.OID)
                pLink.Feature = pFeat
            Next

            Exit Sub

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        Finally

        End Try
    End Sub

    'This Sub calculates the readings for FROMMEASURE and TOMEASURE based on the linear
    'referencing system used by RF1, NHD, EN and ERF.  This field is used to determine the 
    'measures along the link
    Public Sub CalcNHD(ByVal pLinkColl As Collection, ByVal sRtFld As String)
        Try

            Dim i As Integer
            Dim pLink As clsLink
            Dim pMeasureField As Long
            Dim pFeat As IFeature
            Dim pRchPoly As IPolyline
            Dim pNewPoly As IPolyline
            Dim pFrom As IPoint
            Dim pTo As IPoint
            Dim dFromM As Double
            Dim dToM As Double

            For i = 1 To pLinkColl.Count
                pLink = pLinkColl.Item(i)
                ' Needs pLink.Feature from CalcFeatures and pLink.Polyline from CalcGeometries. A
                ' link missing either one sends the whole loop to the error handler.
                pFeat = pLink.Feature
                pMeasureField = pFeat.Class.FindField(sRtFld)
                If pMeasureField > -1 Then
                    'WE FOUND THE FIELD
                    If Not IsDBNull(pFeat.Value(pMeasureField)) Then
                        pLink.ReachCode = pFeat.Value(pMeasureField)
                    Else
                        ' A null value and a missing field both give the text "<Null>", so the two
                        ' cases can't be told apart afterwards.
                        pLink.ReachCode = "<Null>"
                    End If
                Else
                    'WE COULD NOT FIND THE FIELD
                    pLink.ReachCode = "<Null>"
                End If
                'GRAB THE ORIGINALNHD REACH POLYLINE AND DO A SIMPLIFY SO THAT THE ORIENTATION MATCHES THE LINK FLOW DIRECTION
                pRchPoly = pFeat.ShapeCopy
                Simplify(pRchPoly)

                'TAKE THE LINK POLYLINE, SIMPLIFY THE REACH POLYLINE AGAIN, THEN GET THE MEASURES
                'BY FROM AND TO POINTS AND ASSIGN TO PLINK
                pNewPoly = pLink.Polyline
                Simplify(pRchPoly)
                'DO WE NEED THIS REORIENT
                pFrom = pNewPoly.FromPoint    'get from and to points so we can get measures for these
                pTo = pNewPoly.ToPoint
                ' Each end of the link is projected onto the nearest point of the reach polyline
                ' and takes that point's measure.
                dFromM = GetMeasureAtPoint(pRchPoly, pFrom)
                dToM = GetMeasureAtPoint(pRchPoly, pTo)


                ' Afterwards FMeasure is never greater than TMeasure. With dFromM 42.5 and dToM
                ' 17.0, FMeasure becomes 17.0 and TMeasure 42.5, and the link polyline is reversed
                ' so its from point sits at the lower measure. Equal measures also take the else
                ' branch, so the line is reversed in that case too.
                If dFromM < dToM Then
                    pLink.FMeasure = dFromM
                    pLink.TMeasure = dToM
                Else
                    'SWAP THE MEASURES AND REVERSE THE LINK POLYLINE
                    pLink.FMeasure = dToM
                    pLink.TMeasure = dFromM
                    pNewPoly.ReverseOrientation()
                End If
            Next i

            Exit Sub

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Exit Sub
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Exit Sub
        Finally

        End Try
    End Sub  'CalcNHD

    'This Function returns the measure at any given point along the input polyline supplied
    Public Function GetMeasureAtPoint(ByVal pPolyline As IPolyline, _
                                        ByVal pInPoint As IPoint) As Double
        Try

            'GET A POINT ON THE LINE
            Dim pPoint As IPoint
            Dim DstA As Double
            Dim Dst As Double
            Dim Side As Boolean
            pPoint = New Point

            ' With no segment extension, a point beyond either end of the reach takes the measure
            ' at that end. Only the M of the returned point is used.
            pPolyline.QueryPointAndDistance(esriSegmentExtension.esriNoExtension, pInPoint, True, pPoint, DstA, Dst, Side)

            GetMeasureAtPoint = pPoint.M

            Exit Function

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            ' A result of 0 on error can't be told apart from a real measure of 0.
            GetMeasureAtPoint = 0
            Exit Function
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            GetMeasureAtPoint = 0
            Exit Function
        Finally

        End Try
    End Function

    'This function takes as its input parameter a collection of objects of type clsLink
    'and builds a collection of unique objects of type clsLink.  pLinkColl may contain duplicate
    'links which are then removed in the output collection.  Each object in the output collection will have
    'a unique class ID and OID pair.
    Public Function MakeFCDict(ByVal pLinkColl As Collection) As Collection
        Try
            Dim pLink As clsLink
            Dim pOutLinkColl As Collection
            Dim pID As clsLink
            Dim bFoundIt As Boolean

            Dim i As Integer
            Dim j As Integer

            'DECLARE A COLLECTION IN WHICH TO STICK THE PLINKS
            pOutLinkColl = New Collection

            'GO THROUGH THE PLINK COLLECTION FILLING IN THE NEW FCDICT
            For i = 1 To pLinkColl.Count
                pLink = pLinkColl.Item(i)
                bFoundIt = False
                For j = 1 To pOutLinkColl.Count
                    pID = pOutLinkColl.Item(j)
                    ' SubID is not compared, so links on different parts of one feature collapse
                    ' to the first one seen. Input order is kept, and the nested scan costs about
                    ' n squared comparisons.
                    If pID.ClassID = pLink.ClassID And pID.OID = pLink.OID Then
                        bFoundIt = True
                        Exit For
                    End If
                Next

                If Not bFoundIt Then
                    'WE DIDN'T FIND THIS CLSID/OID PAIR IN THE OUTPUT COLLECTION
                    'SO ADD IT TO THE OUTPUT COLLECTION
                    pOutLinkColl.Add(pLink)
                End If
            Next

            'EXIT WITH THE FCDICT IF ONE WAS RETURNED COMPLETE
            MakeFCDict = pOutLinkColl
            Exit Function

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            MakeFCDict = Nothing
            Exit Function
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            MakeFCDict = Nothing
            Exit Function
        Finally

        End Try
    End Function 'MakeFCDict

    'This function takes as its input a feature class, and a collection of OIDs.  It then returns
    'a collection of the features for all the OIDs passed in c, keyed by OID.
    Public Function MakeFeatureDict(ByVal pFC As IFeatureClass, ByVal c As Collection) As Collection
        Dim pFeatCur As IFeatureCursor
        Dim pFeature As IFeature
        Dim pFeatDict As Collection
        Try

            Dim pOIDArr() As Integer


            'GROVEL THROUGH THE COLLECTION CREATING AN ARRAY OF INTEGERS OF OIDS
            pOIDArr = System.Array.ConvertAll(Of Long, Integer)(Coll2Array(c), Function(v As Long) CInt(v))

            'CALL GETFEATURES PASSING IN THE ARRAY OF OIDS AND A FALSE CREATE ARG
            pFeatCur = pFC.GetFeatures(pOIDArr, False)

            'DECLARE A NEW COLLECTION
            pFeatDict = New Collection

            'GET THE FIRST FEATURE 
            pFeature = pFeatCur.NextFeature

            'WHILE THE FEATURE IS NOT NOTHING, ADD IT TO THE PFEATUREDICT
            'AND GET THE NEXT FEATURE
            While Not pFeature Is Nothing
                ' The key is the OID as text, so features are looked up with CStr(oid). The cursor
                ' was opened with recycling off, so each stored feature is a separate object
                ' rather than one reused row.
                pFeatDict.Add(pFeature, CStr(pFeature.OID), vbNullString, vbNullString)
                pFeature = pFeatCur.NextFeature
            End While

            'RETURN PFEATUREDICT
            MakeFeatureDict = pFeatDict

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            MakeFeatureDict = Nothing
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            MakeFeatureDict = Nothing
        Finally
            ' MakeFeatureDict already holds the collection, so clearing pFeatDict here does not
            ' empty the result. Forcing a collection lets the cursor's COM object be released.
            pFeatCur = Nothing
            pFeatDict = Nothing
            pFeature = Nothing
            GC.Collect()
            'MS KB 315981
        End Try
    End Function

    'This subrutine takes a collection of longs (EIDs) and returns an array
    'of longs.
    Public Function Coll2Array(ByVal c As Collection) As Long()
        Try

            Dim pLongArray() As Long
            Dim pIndex As Long

            'DIMENSION THE ARRAY TO ALLOW FOR ALL THE EIDS
            ReDim pLongArray(c.Count - 1)

            'GO THROUGH THE COLLECTION AND BUILD THE ARRAY
            For pIndex = 1 To c.Count
                ' The collection is 1-based and the array 0-based, hence the shift by one. An
                ' empty collection gives a zero-length array. An item that can't convert to Long
                ' makes the function return Nothing.
                pLongArray((pIndex - 1)) = c.Item(pIndex)
            Next

            Coll2Array = pLongArray

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Coll2Array = Nothing
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Coll2Array = Nothing

        Finally

        End Try

    End Function

    'This routine finds the edges adjacent to the supplied junction and adds a link for each
    'of them to the link collection.  It uses a forward star object to traverse from the junction
    'to its adjacent edges.  Each adjacent edge is checked against the supplied edge collection
    '(the selected geometric network edges); for each edge found there that is not yet in the
    'link collection a new link is created, with its from and to junctions set according to the
    'edge's orientation.  One link for every edge.
    Sub BuildLinksForJunction(ByVal pFStar As ESRI.ArcGIS.Geodatabase.IForwardStar, _
                                 ByVal lFromJuncEID As Long, _
                                 ByVal pLinkColl As Collection, _
                                 ByVal pEColl As Collection)
        Try
            Dim lConnectedCount As Long
            Dim lEdgeEID As Long
            Dim bDidIt As Boolean
            Dim lJuncEIDTo As Long
            Dim pNetWeight As ESRI.ArcGIS.Geodatabase.INetWeight
            Dim blnTraverse As Boolean
            Dim blnFound As Boolean
            Dim pNetFeat As clsNetFeat

            ' Declare loop and counter variables
            Dim i As Integer
            Dim j As Long
            Dim pLink As clsLink

            ' The first argument is the parent edge EID, and 0 passes none. CInt narrows the
            ' junction EID to Integer, so a value above Integer.MaxValue raises an overflow.
            pFStar.FindAdjacent(0, CInt(lFromJuncEID), lConnectedCount)

            For j = 0 To lConnectedCount - 1
                pFStar.QueryAdjacentEdge(j, lEdgeEID, bDidIt, pNetWeight)
                blnFound = False
                ' An adjacent edge is kept only when it is also in the selected edge collection.
                For i = 1 To pEColl.Count
                    pNetFeat = pEColl.Item(i)
                    If lEdgeEID = pNetFeat.EID Then
                        blnFound = True
                        Exit For
                    End If
                Next

                If blnFound Then
                    pFStar.QueryAdjacentJunction(j, lJuncEIDTo, pNetWeight)

                    'NOW SEE IF WE ALREADY HAVE ADDED A LINK TO THE LINK COLLECTION
                    blnFound = False
                    ' This check must come before Add. The collection is keyed by EdgeEID text, so
                    ' adding the same edge twice would raise and end the whole routine. The scan
                    ' does not stop at the first match.
                    For i = 1 To pLinkColl.Count
                        pLink = pLinkColl.Item(i)
                        If lEdgeEID = pLink.EdgeEID Then
                            blnFound = True
                        End If
                    Next

                    'IF NOT IN THE LINK COLL THEN CREATE NEW LINK AND ADD IT 
                    If Not blnFound Then
                        pLink = New clsLink
                        pLink.EdgeEID = lEdgeEID
                        ' When bDidIt is True, the adjacent junction becomes the from junction and
                        ' the supplied junction the to junction. Otherwise the supplied junction
                        ' is the from junction.
                        If bDidIt Then
                            'WE HAVE TO DETERMINE THE FROM AND TO JUNCTIONS BASED ON WHETHER 
                            'BDIDIT CONFIRMS THAT THE CLICKED JUNCTION IS THE FROM JUNCTION OR
                            'IF THE CONNECTED JUNCTION IS THE FROM JUNCTION
                            pLink.FromJunction = lJuncEIDTo
                            pLink.ToJunction = lFromJuncEID
                        Else
                            pLink.FromJunction = lFromJuncEID
                            pLink.ToJunction = lJuncEIDTo
                        End If

                        'ADD THE OBJECT TO THE COLLECTION
                        pLinkColl.Add(pLink, CStr(pLink.EdgeEID))
                    End If 'ADD LINK

                End If

            Next

            Exit Sub


        Catch ex As COMException
            ' Errors are reported and not passed on. Links added before the error stay in
            ' pLinkColl.
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    'This version of Build Links is to be used with geometric networks. It takes as
    'its input parameters a collection of selected junctions and a collection of selected edges
    'within the geometric network.  It returns a collection of links, which consists of the
    'geometric network edges with their from and to junctions
    Function BuildLinks(ByVal pGeoNetwork As IGeometricNetwork, _
                        ByVal pJColl As Collection, _
                        ByVal pEColl As Collection) As Collection
        Try
            ' Declare Geometric Network Specific Portions
            Dim pFStar As IForwardStar
            Dim blnFeedback As Boolean
            Dim lEID As Long
            Dim pPolyline As IPolyline
            Dim vEdgeEID As Object
            Dim lEdgeEID As Integer
            Dim pEdgeFeat As IEdgeFeature
            Dim lFromJunctionEID As Long
            Dim lToJunctionEID As Long
            Dim pEnumEIDInfo As IEnumEIDInfo
            Dim pEIDHelper As IEIDHelper
            Dim pEIDInfo As IEIDInfo
            Dim pFeature As IFeature
            Dim pEnumNetEID As IEnumNetEID
            Dim pEnumNetEIDBuilder As IEnumNetEIDBuilder
            Dim bDidIt As Boolean
            Dim lJuncEIDTo As Long
            Dim blnTraverse As Boolean
            Dim blnFound As Boolean
            Dim pNetFeat As clsNetFeat

            ' Declare loop and counter variables
            Dim i As Integer
            Dim j As Long
            Dim pLink As clsLink
            Dim pLinkColl As Collection

            ' GEOMETRIC NETWORK SPECIFIC
            pLinkColl = New Collection

            ' Selecting any junction switches to the junction path. Only selected edges that touch
            ' a selected junction become links, and selected edges elsewhere are left out. The
            ' forward star is undirected, so edges on both sides of a junction are found.
            If pJColl.Count > 0 Then

                ' *** GEOMETRIC NETWORK SPECIFIC! ***
                ' (Bring a selection of junctions up to edges)
                pFStar = pGeoNetwork.Network.CreateForwardStar(False, Nothing, Nothing, Nothing, Nothing)

                ' bring a selection of junctions up
                ' to edges. (geometric network)
                For i = 1 To pJColl.Count
                    pNetFeat = pJColl.Item(i)
                    BuildLinksForJunction(pFStar, pNetFeat.EID, pLinkColl, pEColl)
                Next
            Else
                'SELECTED EDGES ONLY
                For i = 1 To pEColl.Count 'iterate through selected edges
                    pNetFeat = pEColl.Item(i)
                    vEdgeEID = pNetFeat.EID 'assign EdgeEID from selected collection to vEdgeEID
                    pLink = New clsLink 'create instance of new clsLink object
                    pLink.EdgeEID = vEdgeEID 'assign EdgeEID

                    'USE THE IEDGEFEATURE GET FROMJUNCTIONEID AND GET TOJUNCTIONEID METHODS TO HELP GET THE
                    '.fromjunction and .tojunction properties of plink

                    'HAVE TO GET JUNCTION EIDS
                    pEIDHelper = New EIDHelper
                    pEIDHelper.GeometricNetwork = pGeoNetwork 'CHECK AND ASSIGN GEOMETRIC NETWORK
                    pEIDHelper.ReturnFeatures = True 'GET FROM AND TO JUNCTIONS
                    pEIDHelper.ReturnGeometries = True

                    ' *** IEIDHelper.CreateEnumEIDInfo requires an IEnumNetEID as an input argument. ***
                    ' *** the enum can be obtained from a set in an INetFlag or it can be built        ***
                    ' *** manually using an EnumNetEIDBuilder. ***

                    pEnumNetEIDBuilder = New EnumNetEIDArray
                    ' CInt narrows the EID, so a value outside the Integer range overflows.
                    lEID = CInt(pNetFeat.EID)
                    pEnumNetEIDBuilder = New EnumNetEIDArray
                    pEnumNetEIDBuilder.ElementType = ESRI.ArcGIS.Geodatabase.esriElementType.esriETEdge
                    pEnumNetEIDBuilder.Network = pGeoNetwork.Network
                    pEnumNetEIDBuilder.Add(lEID)
                    pEnumNetEID = pEnumNetEIDBuilder

                    'GET AN ENUMEIDINFO OBJECT FROM THE EIDHELPER METHODS AND TRAVERSE ALL INFO AND GET ITS FEATURE
                    pEnumEIDInfo = pEIDHelper.CreateEnumEIDInfo(pEnumNetEID)
                    pEnumEIDInfo.Reset()

                    ' The enum holds only the one edge EID added above, so a single Next returns
                    ' its info. The feature is cast to IEdgeFeature to read its junction EIDs.
                    pEIDInfo = pEnumEIDInfo.Next
                    pFeature = pEIDInfo.Feature
                    pEdgeFeat = pFeature
                    lFromJunctionEID = pEdgeFeat.FromJunctionEID 'GET FROM JUNCTION EIDS
                    lToJunctionEID = pEdgeFeat.ToJunctionEID 'GET TO JUNCTIONS
                    pEdgeFeat = Nothing

                    pLink.FromJunction = lFromJunctionEID
                    pLink.ToJunction = lToJunctionEID

                    ' An EID that appears twice in pEColl raises an error here because the key
                    ' repeats, and BuildLinks then returns Nothing.
                    pLinkColl.Add(pLink, CStr(vEdgeEID))

                Next i


            End If

            BuildLinks = pLinkColl
            Exit Function

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            BuildLinks = Nothing
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            BuildLinks = Nothing
        Finally

        End Try

    End Function 'BuildLinks


#End Region  'Subs and Functions

End Module
