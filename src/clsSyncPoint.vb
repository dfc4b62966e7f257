Option Explicit On

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesFile

''' <summary>
''' Snaps InPoint to the nearest target feature, or to FullRoutePolyline when ForceEndMeasures is
''' set, and exposes the reach code, measure, reach date, identifiers and distance in metres as
''' properties.
''' </summary>
Public Class clsSyncPoint


    Private m_sRch As String
    Private m_dMeas As Double
    Private m_sDate As String
    Private m_sComm As String
    Private m_pRchSMDateTab As ITable
    Private m_dOrigMeas As Double
    ''' <summary>
    ''' HitTest search radius, in the units of the target geometries rather than metres.
    ''' </summary>
    Private m_dTol As Double                                'Radius to round to achieve sync point
    Private m_pInPoint As IPoint                            'Input Point for Sync
    Private m_pTargetArray As IArray                        'Array of Target Features
    Private m_pClosestPoint As IPoint                        'Output Closest Point on Input
    ''' <summary>
    ''' Large starting value so any real hit distance is smaller; both sync methods reset it before
    ''' searching.
    ''' </summary>
    Private m_dClosestDist As Double = 999999999999.0#        'Output sync distance
    Private m_iClosestIndex As Integer = 0                    'Output Closest Point Index
    Private m_iClosestSeg As Integer = 0                    'Output Closest Point Segment
    Private m_pClosestRoute As IFeature                        'Output of target feature that matched
    Private m_lClosestComID As Long                            'Output Closest ComId
    Private m_sClosestPermID As String = ""                    'Output Closest Permanent Identifier
    Private m_sGNISID As String                                'Output Closest NHD GNIS ID
    Private m_bForceM As Boolean = False                    'Force the SyncPoint to Snap to m
    Private m_pFullRt As IPolyline                            'Full Route Polyline
    Private m_sOrigRch As String                            'Form Route Reach Code


    ''' <summary>
    ''' Reach code reported when ForceEndMeasures is True, since no target feature is read in that
    ''' case.
    ''' </summary>
    Public Property OrigReach() As String
        Get
            OrigReach = m_sOrigRch
        End Get
        Set(ByVal Value As String)
            m_sOrigRch = Value
        End Set
    End Property


    Public Property FullRoutePolyline() As IPolyline
        Get
            FullRoutePolyline = m_pFullRt
        End Get
        Set(ByVal Value As IPolyline)
            m_pFullRt = Value
        End Set
    End Property


    ''' <summary>
    ''' When True, the point is snapped to FullRoutePolyline and reported against OrigReach instead
    ''' of searching TargetArray.
    ''' </summary>
    Public Property ForceEndMeasures() As Boolean
        Get
            ForceEndMeasures = m_bForceM
        End Get
        Set(ByVal Value As Boolean)
            m_bForceM = Value
        End Set
    End Property


    Public Property OrigMeasure() As Double
        Get
            OrigMeasure = m_dOrigMeas
        End Get
        Set(ByVal Value As Double)
            m_dOrigMeas = Value
        End Set
    End Property


    'SyncComments - Get / Set
    Public Property SyncComments() As String
        Get
            SyncComments = m_sComm
        End Get
        Set(ByVal Value As String)
            m_sComm = Value
        End Set
    End Property


    'ReachSMDateTab - Get / Set
    Public Property ReachSMDateTab() As ITable
        Get
            ReachSMDateTab = m_pRchSMDateTab
        End Get
        Set(ByVal Value As ITable)
            m_pRchSMDateTab = Value
        End Set
    End Property


    'NewReach - Get / Set
    Public Property NewReach() As String
        Get
            NewReach = m_sRch
        End Get
        Set(ByVal Value As String)
            m_sRch = Value
        End Set
    End Property


    'NewMeasure - Get / Set
    Public Property NewMeasure() As Double
        Get
            NewMeasure = m_dMeas
        End Get
        Set(ByVal Value As Double)
            m_dMeas = Value
        End Set
    End Property


    'NewReachSMDate - Get / Set
    Public Property NewReachSMDate() As String
        Get
            NewReachSMDate = m_sDate
        End Get
        Set(ByVal Value As String)
            m_sDate = Value
        End Set
    End Property


    'SearchTol - Get / Set
    Public Property SearchTol() As Double
        Get
            SearchTol = m_dTol
        End Get
        Set(ByVal Value As Double)
            m_dTol = Value
        End Set
    End Property

    'TargetArray - Get/Set
    Public Property TargetArray() As IArray
        Get
            Return m_pTargetArray
        End Get
        Set(ByVal Value As IArray)
            m_pTargetArray = Value
        End Set
    End Property


    'InPoint - Get/Set
    Public Property InPoint() As IPoint
        Get
            Return m_pInPoint
        End Get
        Set(ByVal Value As IPoint)
            m_pInPoint = Value
        End Set
    End Property


    'ClosestPoint - Get/Set
    Public Property ClosestPoint() As IPoint
        Get
            Return m_pClosestPoint
        End Get
        Set(ByVal Value As IPoint)
            m_pClosestPoint = Value
        End Set
    End Property

    'Attributes
    'ClosestDistance - Get / Set
    Public Property ClosestDistance() As Double
        Get
            Return m_dClosestDist
        End Get
        Set(ByVal Value As Double)
            m_dClosestDist = Value
        End Set
    End Property


    'ClosestIndex -  Get / Set
    Public Property ClosestIndex() As Integer
        Get
            Return m_iClosestIndex
        End Get
        Set(ByVal Value As Integer)
            m_iClosestIndex = Value
        End Set
    End Property


    'ClosestSegment - Get / Set
    Public Property ClosestSegment() As Integer
        Get
            Return m_iClosestSeg
        End Get
        Set(ByVal Value As Integer)
            m_iClosestSeg = Value
        End Set
    End Property


    'ClosestRoute - Get / Set
    Public Property ClosestRoute() As IFeature
        Get
            Return m_pClosestRoute
        End Get
        Set(ByVal Value As IFeature)
            m_pClosestRoute = Value
        End Set
    End Property


    'ClosestComID - Get / Set
    Public Property ClosestComID() As Long
        Get
            Return m_lClosestComID
        End Get
        Set(ByVal Value As Long)
            m_lClosestComID = Value
        End Set
    End Property


    'GNISID - Get / Set
    Public Property GNISID() As String
        Get
            Return m_sGNISID
        End Get
        Set(ByVal Value As String)
            m_sGNISID = Value
        End Set
    End Property


    'ClosestPermID - Get / Set
    Public Property ClosestPermID() As String
        Get
            Return m_sClosestPermID
        End Get
        Set(ByVal Value As String)
            m_sClosestPermID = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True when a snap was found and the New* and Closest* properties were filled, and
    ''' False on no hit or any error. Needs InPoint and ReachSMDateTab, plus either TargetArray and
    ''' SearchTol, or FullRoutePolyline and OrigReach when forcing.
    ''' </summary>
    Public Function SyncPointToTarget() As Boolean

        Dim bHit As Boolean
        Dim bNext As Boolean
        Dim pHit As IHitTest
        Dim dDist As Double = 0
        Dim iPtInd As Integer = 0
        Dim iSegInd As Integer = 0
        Dim pFeat As IFeature
        bNext = False
        Dim pPrm As IPolyline
        Dim pNPP As IPoint
        Dim dHitDist As Double


        'Runs The HitTest on the input feature to determine if a line element exists within the specified Tolerance. Return False until a hit is found
        Try
            dDist = 0
            iPtInd = 0
            iSegInd = 0
            bNext = False
            ' Reset on every call so a distance kept from an earlier run cannot stop new hits from
            ' being accepted.
            m_dClosestDist = 99999999999.9
            m_iClosestSeg = 0
            m_iClosestIndex = 0
            m_pClosestPoint = Nothing

            'Test for Forced Measures - if so run the test on the original Route
            If ForceEndMeasures = True Then
                pNPP = New PointClass
                pHit = FullRoutePolyline
                ' The forced case ignores SearchTol and uses a fixed radius of 1000000, so a point
                ' far from the original route still snaps to it.
                bHit = pHit.HitTest(InPoint, 1000000#, esriGeometryHitPartType.esriGeometryPartBoundary, pNPP, dDist, iPtInd, iSegInd, bNext)
                If bHit = True Then
                    If dDist < m_dClosestDist Then
                        m_dClosestDist = dDist
                        m_pClosestPoint = pNPP
                        m_iClosestIndex = iPtInd
                        m_iClosestSeg = iSegInd
                    End If
                End If
                pNPP = Nothing
                'Loop through every input feature until a hit is found
            Else
                ' dDist serves only as the loop index here; the hit distance goes into dHitDist.
                For dDist = 0 To m_pTargetArray.Count - 1
                    pNPP = New PointClass
                    pFeat = m_pTargetArray.Element(dDist)
                    pPrm = pFeat.ShapeCopy
                    pHit = pPrm
                    bHit = pHit.HitTest(m_pInPoint, m_dTol, esriGeometryHitPartType.esriGeometryPartBoundary, pNPP, dHitDist, iPtInd, iSegInd, bNext)
                    If bHit = True Then
                        ' The first feature's hit is always taken; after that a feature replaces
                        ' it only when strictly closer, so on a tie the earlier feature in
                        ' TargetArray wins.
                        If dDist = 0 Or dHitDist < m_dClosestDist Then
                            m_dClosestDist = dHitDist
                            m_pClosestPoint = pNPP
                            m_iClosestIndex = iPtInd
                            m_iClosestSeg = iSegInd
                            m_pClosestRoute = pFeat
                        End If
                    End If
                    pNPP = Nothing
                Next
            End If

            'If the SyncPoint is on the route then clost point will have data
            If Not m_pClosestPoint Is Nothing Then
                'Else find the projected distance on the closest polyline
                m_dClosestDist = GetDistMeters(Clone(m_pInPoint), Clone(m_pClosestPoint))
                MakeAware(m_pClosestPoint, False, False)
                ' The forced result takes no attributes from a feature: GNISID is cleared, while
                ' ComID, PermID and ClosestRoute keep their earlier values.
                If ForceEndMeasures = True Then
                    m_sRch = OrigReach
                    m_dMeas = GetMeasureAtPoint(FullRoutePolyline, ClosestPoint)
                    m_sDate = GetSyncRchSMDate(Me.NewReach)
                    Me.GNISID = ""
                    SyncPointToTarget = True
                    Exit Function
                End If
                ' ReachCode and GNIS_ID are read without checking that the fields exist; ComID and
                ' Permanent_Identifier are read only when present, otherwise the previous values
                ' are kept.
                m_sRch = CStr(m_pClosestRoute.Value(m_pClosestRoute.Fields.FindField("ReachCode")))
                m_dMeas = GetMeasureAtPoint(m_pClosestRoute.ShapeCopy, m_pClosestPoint)
                m_sDate = GetSyncRchSMDate(Me.NewReach)
                If m_pClosestRoute.Fields.FindField("ComID") > -1 Then m_lClosestComID = CLng(m_pClosestRoute.Value(m_pClosestRoute.Fields.FindField("ComID")))
                If m_pClosestRoute.Fields.FindField("Permanent_Identifier") > -1 Then m_sClosestPermID = CStr(m_pClosestRoute.Value(m_pClosestRoute.Fields.FindField("Permanent_Identifier")))
                'Check to see if data has the GNIS Field
                If Not m_pClosestRoute.Value(m_pClosestRoute.Fields.FindField("GNIS_ID")).GetType Is GetType(System.DBNull) Then
                    m_sGNISID = CStr(m_pClosestRoute.Value(m_pClosestRoute.Fields.FindField("GNIS_ID")))
                Else
                    m_sGNISID = ""
                End If
                If Not (m_pClosestRoute Is Nothing) Then
                    Dim mMeas As Double = m_dMeas
                    ' The measure is rounded to 5 decimals, e.g. 42.1234567 becomes 42.12346. The
                    ' output point is then rebuilt from the route at that measure so the point and
                    ' measure agree.
                    mMeas = System.Math.Round(mMeas, 5)

                    ' Looks the point up again on the target's feature class by reach code, at the
                    ' rounded measure.
                    Dim syncPoint As IPoint = GetRouteGeom(m_pClosestRoute.Class, m_sRch, "ReachCode", mMeas, -9999)
                    m_dMeas = mMeas

                    m_pClosestPoint = syncPoint
                    MakeAware(m_pClosestPoint, False, False)
                    SyncPointToTarget = True
                    Exit Function
                Else
                    SyncPointToTarget = False
                    Exit Function
                End If
            Else
                SyncPointToTarget = False
                Exit Function
            End If

        Catch myCOMex As System.Runtime.InteropServices.COMException
            ' Errors are shown to the user and reported as False; output properties may already be
            ' partly updated.
            showErrorMessage(True, myCOMex, "COM Error.")
            SyncPointToTarget = False

            Exit Function
        Catch myEX As Exception
            showErrorMessage(True, myEX, "HEM Error")
            SyncPointToTarget = False
            Exit Function
        Finally

        End Try

    End Function

    'Sync events (all types) to target
    Public Function SyncPointToTargetNHDPoint() As Boolean

        Dim bHit As Boolean
        Dim bNext As Boolean
        Dim pHit As IHitTest
        Dim dDist As Double = 0
        Dim iPtInd As Integer = 0
        Dim iSegInd As Integer = 0
        Dim pFeat As IFeature
        bNext = False

        Dim pNPP As IPoint

        Dim dHitDist As Double

        'Runs The HitTest on the input feature to determine if a line element exists within the specified Tolerance. Return False until a hit is found
        Try
            dDist = 0
            iPtInd = 0
            iSegInd = 0
            bNext = False
            m_dClosestDist = 99999999999.9
            m_iClosestSeg = 0
            m_iClosestIndex = 0
            m_pClosestPoint = Nothing


            'Loop through every input feature until a hit is found
            For dDist = 0 To m_pTargetArray.Count - 1
                pNPP = New PointClass
                pFeat = m_pTargetArray.Element(dDist)
                ' Targets here are points, so a hit is the point itself when it lies within
                ' SearchTol.
                Dim pTargetPnt As IPoint = pFeat.ShapeCopy
                pHit = pTargetPnt
                bHit = pHit.HitTest(m_pInPoint, m_dTol, esriGeometryHitPartType.esriGeometryPartBoundary, pNPP, dHitDist, iPtInd, iSegInd, bNext)
                If bHit = True Then
                    If dDist = 0 Or dHitDist < m_dClosestDist Then
                        m_dClosestDist = dHitDist
                        m_pClosestPoint = pNPP
                        m_iClosestIndex = iPtInd
                        m_iClosestSeg = iSegInd
                        m_pClosestRoute = pFeat
                    End If
                End If
                pNPP = Nothing
            Next


            'If the SyncPoint is on the route then clost point will have data
            If Not m_pClosestPoint Is Nothing Then
                'Else find the projected distance on the closest polyline
                m_dClosestDist = GetDistMeters(Clone(m_pInPoint), Clone(m_pClosestPoint))
                MakeAware(m_pClosestPoint, False, False)

                m_sRch = CStr(m_pClosestRoute.Value(m_pClosestRoute.Fields.FindField("ReachCode")))
                ' A point feature has no measure range, so the measure is always 0.
                m_dMeas = 0.0
                m_sDate = GetSyncRchSMDate(Me.NewReach)
                If m_pClosestRoute.Fields.FindField("ComID") > -1 Then m_lClosestComID = CLng(m_pClosestRoute.Value(m_pClosestRoute.Fields.FindField("ComID")))
                If m_pClosestRoute.Fields.FindField("Permanent_Identifier") > -1 Then m_sClosestPermID = CStr(m_pClosestRoute.Value(m_pClosestRoute.Fields.FindField("Permanent_Identifier")))
                'Check to see if data has the GNIS Field
                If Not m_pClosestRoute.Value(m_pClosestRoute.Fields.FindField("GNIS_ID")).GetType Is GetType(System.DBNull) Then
                    m_sGNISID = CStr(m_pClosestRoute.Value(m_pClosestRoute.Fields.FindField("GNIS_ID")))
                Else
                    m_sGNISID = ""
                End If


                SyncPointToTargetNHDPoint = True
                Exit Function


            Else
                SyncPointToTargetNHDPoint = False
                Exit Function
            End If

        Catch myCOMex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, myCOMex, "COM Error.")
            SyncPointToTargetNHDPoint = False

            Exit Function
        Catch myEX As Exception
            showErrorMessage(True, myEX, "HEM Error")
            SyncPointToTargetNHDPoint = False
            Exit Function
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Returns the ReachSMDate of the first row matching the reach code, formatted by
    ''' DateTime.ToString in the current culture. Returns an empty string when no row matches, the
    ''' field is missing or null, or any error occurs.
    ''' </summary>
    Private Function GetSyncRchSMDate(ByVal sRch As String) As String

        'Gets the Reach's SM Date from the reach code table
        Dim pQF As IQueryFilter = New QueryFilterClass
        Dim pCurs As ICursor
        Dim pRow As IRow
        Dim sDate As System.DateTime
        Try
            ' Single quotes are doubled so a reach code that contains one still forms a valid
            ' where clause.
            pQF.WhereClause = "ReachCode = '" & Replace(sRch, "'", "''") & "'"

            pCurs = m_pRchSMDateTab.Search(pQF, False)
            pRow = pCurs.NextRow
            If pRow Is Nothing Then
                GetSyncRchSMDate = ""
                Exit Function
            End If
            If pRow.Fields.FindField("ReachSMDate") = -1 Then
                GetSyncRchSMDate = ""
                Exit Function
            End If
            If pRow.Value(pRow.Fields.FindField("ReachSMDate")).GetType Is GetType(System.DBNull) Then
                GetSyncRchSMDate = ""
                Exit Function
            End If
            sDate = CDate(pRow.Value(pRow.Fields.FindField("ReachSMDate")))
            If Not IsDate(sDate) Then
                GetSyncRchSMDate = ""
                Exit Function
            End If

            GetSyncRchSMDate = sDate.ToString

        Catch ex As System.Runtime.InteropServices.COMException
            GetSyncRchSMDate = ""
            Exit Function
        Catch ex As Exception
            GetSyncRchSMDate = ""
            Exit Function
        Finally
            pQF = Nothing
            pRow = Nothing
            pCurs = Nothing
            ' Drops the references to the cursor and row and forces a collection, so the COM
            ' cursor is not left open until a later collection.
            GC.Collect()
        End Try


    End Function

    ''' <summary>
    ''' Ground distance in metres, rounded to 4 decimals (0.1 mm). Both points are projected in
    ''' place, which is why the callers pass clones.
    ''' </summary>
    Private Function GetDistMeters(ByVal FromPt As IPoint, ByVal ToPt As IPoint) As Double
        Dim dDist As Double = 0
        'Project to meters to measure euclidean distance
        Dim pCPt As IPoint
        ' The centre is copied before FromPt is projected, because after projection its
        ' coordinates would no longer be longitude and latitude.
        pCPt = Clone(FromPt)
        FromPt = CType(ProjectToMeters(FromPt, pCPt), IPoint)
        ToPt = CType(ProjectToMeters(ToPt, pCPt), IPoint)
        ' If either projection failed, ProjectToMeters has returned Nothing and this call throws
        ' into the caller's error handler.
        Dim pProx As IProximityOperator = FromPt


        ' In an azimuthal equidistant projection centred on FromPt, the straight-line distance
        ' from the centre equals the true ground distance.
        dDist = pProx.ReturnDistance(ToPt)
        dDist = System.Math.Round(dDist, 4)
        GetDistMeters = dDist

    End Function

    Private Function GetSLDist(ByVal FromPt As IPoint, ByVal ToPt As IPoint) As Double
        'Take the FromPt Latitude and get cos for adjustment factor
        Dim dLatRad As Double
        Dim dLatRad2M As Double
        Dim dLat2Rad2M As Double
        Dim dLon As Double
        Dim dLat As Double
        Dim dCrLat As Double
        dCrLat = System.Math.Cos(ToPt.Y)
        dLatRad = dCrLat * 0.0174532925199433

        'Longitude is easy the longitude avgae mile is 68.98
        dLatRad2M = 69.27 * dLatRad
        dLat2Rad2M = 68.98

        'Latitude distance
        dLat = dLat2Rad2M * (FromPt.Y - ToPt.Y)

        'Longitude distance (X)
        dLon = dLatRad2M * (FromPt.X - ToPt.X)

        'Use Pylahgoras (Not really... but it WORKS)
        Dim dFMiles As Double
        dFMiles = (System.Math.Sqrt(dLon) + System.Math.Sqrt(dLat)) / System.Math.Sqrt(2)
        MsgBox(dFMiles)
        Dim dFMeters As Double
        dFMeters = dFMiles * 1609
        GetSLDist = dFMeters

    End Function

    ''' <summary>
    ''' Projects pGeom in place and returns the same object. Returns Nothing, after showing the
    ''' error, if projection fails.
    ''' </summary>
    Private Function ProjectToMeters(ByVal pGeom As IGeometry5, ByVal pCenterPt As IPoint) As IGeometry
        Try
            Dim pPRJ As ISpatialReference
            pPRJ = GetMeterPrj(pCenterPt.X, pCenterPt.Y)
            pGeom.Project(pPRJ)
            ProjectToMeters = pGeom
            Exit Function
        Catch myCOMex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, myCOMex, "COM Error.")
            ProjectToMeters = Nothing
            Exit Function
        Catch myEX As Exception
            showErrorMessage(True, myEX, "HEM Error")
            ProjectToMeters = Nothing
            Exit Function
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Builds a metre-based azimuthal equidistant system on NAD83. The x value is used as the
    ''' central meridian, so the centre must be given as longitude and latitude in degrees.
    ''' </summary>
    Private Function GetMeterPrj(ByVal x As Double, ByVal y As Double) As ISpatialReference
        '#####PURPOSE:
        'Creates a projection centered on the specified X,Y
        '=================================================================

        'Create a Spatial Reference Factory
        Dim pSpatRefFact As ISpatialReferenceFactory
        pSpatRefFact = New SpatialReferenceEnvironmentClass

        '#####Azimuthal Equidistanct projection
        Dim pProjection As IProjection
        pProjection = pSpatRefFact.CreateProjection(esriSRProjectionType.esriSRProjection_AzimuthalEquidistant)

        '#########################################
        '#####    Create a projected coordinate system and
        '#####    set up the group of parameter objects

        'First, define the standard geographic coordinate system and meter units
        Dim parCol(2) As IParameter
        Dim nad83 As IGeographicCoordinateSystem
        Dim linearunit As ILinearUnit
        Dim pPCS As IProjectedCoordinateSystem
        Dim pPCSEdit As IProjectedCoordinateSystemEdit

        linearunit = pSpatRefFact.CreateUnit(esriSRUnitType.esriSRUnit_Meter)
        nad83 = pSpatRefFact.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_NAD1983)

        ' The central meridian is set from x; a new system is built for every call because the
        ' centre changes with each point.
        parCol(0) = pSpatRefFact.CreateParameter(esriSRParameterType.esriSRParameter_CentralMeridian)
        parCol(0).Value = x

        parCol(1) = pSpatRefFact.CreateParameter(esriSRParameterType.esriSRParameter_LatitudeOfOrigin)
        parCol(1).Value = y


        'Declare the projected coordinate system
        pPCS = New ProjectedCoordinateSystemClass
        pPCSEdit = CType(pPCS, IProjectedCoordinateSystemEdit)


        'Define the projected coordinate system with the parameter collection
        DefinePCS("AziEqui", "", "", "", "", _
        nad83, linearunit, pProjection, parCol, pPCSEdit)

        GetMeterPrj = pPCS
        'The spatial reference can now be used by geometries on disk or memory
    End Function

    ''' <summary>
    ''' Applies the given name, geographic system, unit, projection and parameters to pPCSEdit
    ''' through IProjectedCoordinateSystemEdit.Define.
    ''' </summary>
    Public Sub DefinePCS(ByVal vName As Object, ByVal vAlias As Object, ByVal vAbbrev As Object, _
                        ByVal vRemarks As Object, ByVal vUseage As Object, ByVal vGCS As Object, _
                        ByVal vProjectedUnit As Object, ByVal vProjection As Object, _
                        ByVal vParameters As Object, ByVal pPCSEdit As IProjectedCoordinateSystemEdit)

        'There are substantially more specialized
        'projections available in ArcGIS. This function provides
        'a convienient wrapper for setting up a few of the more
        'useful projected coordinate systems.

        'The general steps are as follows:
        '1) Define the geographic coordinate system
        ' (use ISpatialReferenceFactory::CreateGeographicCoordinateSystem function )
        '   and pass it a enum esriSRGeoCSType
        '2) Get the desired units as a pUnit
        '3) Create the projection with pSpatRefFact.CreateProjection and a
        ' esriSRProjectionType
        '4) Define the projection with ISpatialReferenceFactory::CreateParameter
        'and a esriSRProjectionParameterType enum
        '5) Define the PCS parameters using ISpatialReferenceFactory::CreateParameterizedSRS
        '6) Define the new PCS using the IProjectedCoordinateSystemEdit definition
        '7) Return the projected coordinates system pPCS for its use
        ' by Geometries on the disk or in memory

        pPCSEdit.Define(vName, vAlias, vAbbrev, vRemarks, , vGCS, _
                                 vProjectedUnit, vProjection, vParameters)

    End Sub

End Class
