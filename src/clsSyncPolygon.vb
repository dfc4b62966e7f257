' Finds which candidate waterbody feature overlaps an input polygon the most, keeps that overlap
' as the new polygon, and reports how much the area changed. The caller sets InPolygon and
' TargetArray, which holds IFeature elements, then calls SyncPolygon. When it returns True,
' NewPolygon, NewReach, PercentAreaChange and CAC hold the results. SyncPolygon first drops
' candidates with no area overlap, GetLargestIntersectingFeat picks the largest overlap and its
' ReachCode, and the two Calc functions compare InPolygon with NewPolygon. Errors are shown
' through showErrorMessage and turn into False, Nothing or -9999.
Option Strict On
Option Explicit On

Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.NetworkAnalysis
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.CartoUI
Imports System.Runtime.InteropServices

''' <summary>
''' Main class for syncing waterbody poly's to source.
''' </summary>
Public Class clsSyncPolygon
    Private m_pWBFC As IFeatureClass
    ''' <summary>
    ''' Intersection area divided by union area of InPolygon and NewPolygon, or -9999 when it can't
    ''' be computed.
    ''' </summary>
    Private m_dCAC As Double
    ''' <summary>
    ''' Absolute area difference as a percent of the larger of the two areas, so it runs from 0 to
    ''' 100, or -9999 on failure.
    ''' </summary>
    Private m_dPerc As Double
    ''' <summary>
    ''' ReachCode of the feature with the largest overlap; empty when that field is missing or null.
    ''' </summary>
    Private m_sNewRch As String
    Private m_pInPoly As IPolygon
    ''' <summary>
    ''' Holds the intersection of InPolygon with the chosen feature, not that feature's whole shape.
    ''' </summary>
    Private m_pNewPoly As IPolygon
    Private m_pTargetArray As IArray

    Public Property WaterbodyFC() As IFeatureClass
        Get
            Return m_pWBFC
        End Get
        Set(ByVal value As IFeatureClass)
            m_pWBFC = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set before SyncPolygon; if it is Nothing, reading Count throws, the general handler
    ''' catches it and SyncPolygon returns False.
    ''' </summary>
    Public Property TargetArray() As IArray
        Get
            Return m_pTargetArray
        End Get
        Set(ByVal value As IArray)
            m_pTargetArray = value
        End Set
    End Property

    ''' <summary>
    ''' SyncPolygon simplifies this geometry in place, so the caller's polygon object is modified.
    ''' </summary>
    Public Property InPolygon() As IPolygon
        Get
            Return m_pInPoly
        End Get
        Set(ByVal value As IPolygon)
            m_pInPoly = value
        End Set
    End Property

    Public Property NewPolygon() As IPolygon
        Get
            Return m_pNewPoly
        End Get
        Set(ByVal value As IPolygon)
            m_pNewPoly = value
        End Set
    End Property

    Public Property NewReach() As String
        Get
            Return m_sNewRch
        End Get
        Set(ByVal value As String)
            m_sNewRch = value
        End Set
    End Property

    Public Property PercentAreaChange() As Double
        Get
            Return m_dPerc
        End Get
        Set(ByVal value As Double)
            m_dPerc = value
        End Set
    End Property

    Public Property CAC() As Double
        Get
            Return m_dCAC
        End Get
        Set(ByVal value As Double)
            m_dCAC = value
        End Set
    End Property

    ''' <summary>
    ''' Function to make sure the new poly is not disjoint.
    ''' </summary>
    Public Function SyncPolygon() As Boolean

        Try 'Poly Selection
            Dim pIntArray As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass
            Dim pWBPoly As IPolygon
            Dim pGeometryTopoOp As ITopologicalOperator2
            Dim pWBFeat As IFeature
            Dim i As Long
            Dim pIntPoly As IPolygon
            ' First pass only filters: it keeps the features whose overlap with InPolygon has
            ' area.
            For i = 0 To TargetArray.Count - 1
                pWBFeat = CType(TargetArray.Element(CInt(i)), IFeature)
                ' ShapeCopy gives a separate geometry, so Simplify below does not change the
                ' stored feature shape.
                pWBPoly = CType(pWBFeat.ShapeCopy, IPolygon)
                pGeometryTopoOp = CType(pWBPoly, ITopologicalOperator2)
                ' Clearing the known-simple flag makes Simplify actually check and repair the
                ' geometry before Intersect uses it.
                pGeometryTopoOp.IsKnownSimple_2 = False
                pGeometryTopoOp.Simplify()
                pGeometryTopoOp = CType(Me.InPolygon, ITopologicalOperator2)
                pGeometryTopoOp.IsKnownSimple_2 = False
                pGeometryTopoOp.Simplify()
                ' Asking for a 2D result means features that only touch InPolygon along an edge or
                ' at a point give an empty polygon and are skipped.
                pIntPoly = CType(pGeometryTopoOp.Intersect(pWBPoly, esriGeometryDimension.esriGeometry2Dimension), IPolygon)
                If Not pIntPoly Is Nothing Then
                    If pIntPoly.IsEmpty = False Then
                        pIntArray.Add(pWBFeat)
                    End If
                End If
                pIntPoly = Nothing
            Next i
            'Check that there are features. If none, exit.
            If pIntArray.Count = 0 Then
                Return False
            End If
            'Loop through array and get polygon with greatest area
            pWBPoly = GetLargestIntersectingFeat(pIntArray)
            If pWBPoly Is Nothing Then
                Return False
            End If
            If pWBPoly.IsEmpty Then
                Return False
            End If
            MakeAware(pWBPoly, False, False)
            Me.NewPolygon = pWBPoly
            ' NewPolygon must be assigned before these two calls, because both read it.
            Me.PercentAreaChange = CalcPercentAreaChange()
            Me.CAC = CalcCAC()
            pGeometryTopoOp = Nothing
            pWBPoly = Nothing
            pWBFeat = Nothing
            Return True
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Recomputes each intersection and returns the one with the largest area, setting NewReach
    ''' from the same feature. Returns Nothing when no intersection has area.
    ''' </summary>
    Private Function GetLargestIntersectingFeat(ByVal pIntArray As IArray) As IPolygon
        Try
            Dim dArea As Double
            Dim pWBArea As IArea
            Dim pIntPoly As IPolygon
            Dim pNewPoly As IPolygon
            Dim pGeometryTopoOp As ITopologicalOperator2
            Dim pWBFeat As IFeature
            ' Any real area is at least 0, so the first non-empty intersection always beats this
            ' seed. The strict greater-than comparison means a tie keeps the earlier feature.
            dArea = -9999
            For i As Long = 0 To pIntArray.Count - 1
                pWBFeat = CType(pIntArray.Element(CInt(i)), IFeature)
                pNewPoly = CType(pWBFeat.ShapeCopy, IPolygon)
                pNewPoly = CType(pWBFeat.ShapeCopy, IPolygon)
                pGeometryTopoOp = CType(pNewPoly, ITopologicalOperator2)
                pGeometryTopoOp.IsKnownSimple_2 = False
                pGeometryTopoOp.Simplify()
                pGeometryTopoOp = CType(Me.InPolygon, ITopologicalOperator2)
                pGeometryTopoOp.IsKnownSimple_2 = False
                pGeometryTopoOp.Simplify()
                pIntPoly = CType(pGeometryTopoOp.Intersect(pNewPoly, esriGeometryDimension.esriGeometry2Dimension), IPolygon)
                If Not pIntPoly Is Nothing Then
                    If pIntPoly.IsEmpty = False Then
                        pWBArea = CType(pIntPoly, IArea)
                        If pWBArea.Area > dArea Then
                            'This is the largest so far.
                            dArea = pWBArea.Area
                            ' Assigning to the function name sets the return value; it stays
                            ' Nothing if no feature passes the checks.
                            GetLargestIntersectingFeat = pIntPoly
                            'Grab this feature's reachcode.
                            If pWBFeat.Fields.FindField("ReachCode") > -1 Then
                                If pWBFeat.Value(pWBFeat.Fields.FindField("ReachCode")) Is DBNull.Value Then
                                    Me.NewReach = ""
                                Else
                                    Me.NewReach = CType(pWBFeat.Value(pWBFeat.Fields.FindField("ReachCode")), String)
                                End If
                            Else
                                Me.NewReach = ""
                            End If
                        End If
                    End If
                End If
            Next
            pWBFeat = Nothing
            pNewPoly = Nothing
            pGeometryTopoOp = Nothing
            pIntPoly = Nothing
            pWBArea = Nothing
            Return GetLargestIntersectingFeat
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Zero input area returns -9999 to avoid dividing by zero. Example: input area 100 and new
    ''' area 80 give 20 / 100 * 100 = 20, and swapping the two areas also gives 20.
    ''' </summary>
    Public Function CalcPercentAreaChange() As Double
        Try
            Dim dInA As Double
            Dim dNewA As Double
            Dim dPerc As Double
            Dim pOldArea As IArea = CType(Me.InPolygon, IArea)
            dInA = pOldArea.Area
            If dInA = 0 Then
                Return -9999
            End If
            pOldArea = CType(Me.NewPolygon, IArea)
            dNewA = pOldArea.Area
            dPerc = (Math.Abs(dInA - dNewA) / Math.Max(dInA, dNewA)) * 100
            Return dPerc
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return -9999
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Return -9999
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Ratio of overlap to combined area: 1 for identical polygons, 0 for no overlap. From
    ''' SyncPolygon, NewPolygon already lies inside InPolygon, so the union is InPolygon itself.
    ''' Example: input area 100 and new area 80 give 80 / 100 = 0.8, which matches a
    ''' PercentAreaChange of 20.
    ''' </summary>
    Public Function CalcCAC() As Double
        Try
            Dim dA As Double
            Dim dNewA As Double
            Dim dCAC As Double
            Dim pTopo As ITopologicalOperator
            Dim pIntPoly As IPolygon
            Dim pJoinPoly As IPolygon
            Dim pArea As IArea
            pTopo = CType(Me.InPolygon, ITopologicalOperator)
            'Get intersecting poly
            pIntPoly = CType(pTopo.Intersect(Me.NewPolygon, esriGeometryDimension.esriGeometry2Dimension), IPolygon)
            If pIntPoly Is Nothing Then
                Return -9999
            End If
            pArea = CType(pIntPoly, IArea)
            dA = pArea.Area
            'Get joined polygon.
            pJoinPoly = CType(pTopo.Union(Me.NewPolygon), IPolygon)
            If pJoinPoly Is Nothing Then
                Return -9999
            End If
            pArea = CType(pJoinPoly, IArea)
            dNewA = pArea.Area
            ' An empty union would divide by zero, so it returns -9999 instead.
            If dNewA = 0 Then
                Return -9999
            End If
            dCAC = dA / dNewA
            Return dCAC
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return -9999
        Catch ex As Exception
            Call showErrorMessage(True, ex, "HEM Error")
            Return -9999
        Finally
        End Try
    End Function
End Class
