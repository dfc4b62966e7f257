' Helpers for the ArcMap extension that build marker symbols from a numeric type, reach the focus
' map's active view, test whether an event feature class has a companion "_M" table, and merge
' every feature sharing a ReachCode into one simplified polyline. Each public function catches COM
' and general exceptions and reports them through showErrorMessage. On error it returns Nothing or
' False instead of throwing, so callers must check the result. Symbol colors are built with
' MakeColor from VB RGB values.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geometry
Imports System.Math
Imports ESRI.ArcGIS.NetworkAnalysis
Imports ESRI.ArcGIS.Location
Imports System.Reflection
Imports System.Runtime.InteropServices

Partial Module mdlShared

    ''' <summary>
    ''' Starts every symbol as a 7.8-point circle, then types 0 to 6 override the color and, for
    ''' some, the style, size and angle. An unlisted type such as 9 keeps the plain circle with no
    ''' fill color set here.
    ''' </summary>
    Public Function MakeMarkerSym(ByVal pType As Integer) As ESRI.ArcGIS.Display.ISimpleMarkerSymbol

        Try
            MakeMarkerSym = New ESRI.ArcGIS.Display.SimpleMarkerSymbol
            MakeMarkerSym.Style = ESRI.ArcGIS.Display.esriSimpleMarkerStyle.esriSMSCircle
            MakeMarkerSym.Size = 7.8

            Select Case pType
                Case 0  'Study Feature
                    MakeMarkerSym.Color = MakeColor(VB.RGB(255, 255, 0))
                Case 1  'Emergency Action
                    MakeMarkerSym.Color = MakeColor(VB.RGB(0, 255, 0))
                Case 2  'Cross-sections
                    MakeMarkerSym.Color = MakeColor(VB.RGB(255, 0, 0))
                Case 3  'Ouput point symbol
                    MakeMarkerSym.Color = MakeColor(VB.RGB(255, 255, 0))
                    MakeMarkerSym.Size = 10
                ' Type 4 matches type 3 in fill and size, but unlike 3 it falls into the outlined
                ' branch below.
                Case 4
                    MakeMarkerSym.Color = MakeColor(VB.RGB(255, 255, 0))
                    MakeMarkerSym.Size = 10
                Case 5  'Rapid assessment dam foot print
                    MakeMarkerSym.Style = ESRI.ArcGIS.Display.esriSimpleMarkerStyle.esriSMSCross
                    MakeMarkerSym.Size = 16
                    MakeMarkerSym.Angle = 45
                    MakeMarkerSym.Color = MakeColor(VB.RGB(255, 0, 0))
                Case 6  'Rapid assessment scour hole
                    MakeMarkerSym.Style = ESRI.ArcGIS.Display.esriSimpleMarkerStyle.esriSMSSquare
                    MakeMarkerSym.Color = MakeColor(VB.RGB(255, 69, 0))
                    MakeMarkerSym.Size = 7
            End Select

            ' Types 3, 5 and 6 draw without an outline. Every other value, including types outside
            ' 0 to 6, gets a 1.2-point blue outline.
            If pType = 3 Or pType = 5 Or pType = 6 Then
                'don't use outline
                MakeMarkerSym.Outline = False
            Else
                MakeMarkerSym.Outline = True    'use an outline on these symbols
                MakeMarkerSym.OutlineColor = MakeColor(VB.RGB(0, 21, 255))
                MakeMarkerSym.OutlineSize = 1.2
            End If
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
    ''' The focus map is converted to IActiveView implicitly, which Option Strict Off allows. If the
    ''' document cannot be reached, the function returns Nothing.
    ''' </summary>
    Public Function GetAV() As ESRI.ArcGIS.Carto.IActiveView

        Dim pMxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument

        Try
            pMxDoc = GetHEMApp.Document
            GetAV = pMxDoc.FocusMap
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
    ''' On an exception the error is shown and the function returns its default value, Nothing.
    ''' </summary>
    Private Function GetCentroid(ByVal pArea As ESRI.ArcGIS.Geometry.IArea) As ESRI.ArcGIS.Geometry.IPoint 'pointsymbol

        Try
            GetCentroid = pArea.Centroid
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Looks for a table named after the event dataset plus "_M" in the same workspace. For
    ''' example, dataset "Events" leads to a check for "Events_M", qualified with the owner parsed
    ''' from that name.
    ''' </summary>
    Public Function IsMultiEvent(ByVal pEvtFC As ESRI.ArcGIS.Geodatabase.IFeatureClass) As Boolean

        Dim pDS As ESRI.ArcGIS.Geodatabase.IDataset
        Dim pFeatWk As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
        Dim pTab As ESRI.ArcGIS.Geodatabase.ITable
        Dim pWS2 As ESRI.ArcGIS.Geodatabase.IWorkspace2

        Dim pSQLSyntax As ESRI.ArcGIS.Geodatabase.ISQLSyntax
        Dim strDBFeatClass As String
        Dim strQualifiedDBFeatClass As String
        Dim strDB As String
        Dim strOwner As String
        Dim strTable As String

        Try
            pDS = pEvtFC
            pFeatWk = pDS.Workspace
            'Assume the multi-event is in the same db connection as the event, may need to change in future versions
            pWS2 = pDS.Workspace
            strDBFeatClass = pDS.Name & "_M"

            'Use the sql synatx object to parse the table name
            strDB = ""
            strOwner = ""
            strTable = ""
            pSQLSyntax = pDS.Workspace
            ' ParseTableName fills the database, owner and table strings through ByRef arguments.
            ' Only the owner is used afterwards, to qualify the name.
            pSQLSyntax.ParseTableName(strDBFeatClass, strDB, strOwner, strTable)

            'Build the qualified name of the table
            strQualifiedDBFeatClass = GetQualifiedName(pDS.Workspace, strDBFeatClass, strOwner)

            ' Any error along the way also yields False, so callers cannot tell a missing table
            ' from a failed lookup.
            If pWS2.NameExists(esriDatasetType.esriDTTable, strQualifiedDBFeatClass) = True Then
                IsMultiEvent = True
            Else
                IsMultiEvent = False
            End If

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return False
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return False
        Finally
        End Try

    End Function

    ''' <summary>
    ''' Unions every feature whose ReachCode equals pRtID into one polyline in the feature class's
    ''' spatial reference.
    ''' </summary>
    Public Function GetHEMRouteGeometry(ByVal pRtID As String, _
                                       ByVal pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass) As ESRI.ArcGIS.Geometry.IPolyline
        Dim pGeomBag As ESRI.ArcGIS.Geometry.IGeometryBag = New ESRI.ArcGIS.Geometry.GeometryBag
        Dim pGeomColl As ESRI.ArcGIS.Geometry.IGeometryCollection
        Dim pFCur As ESRI.ArcGIS.Geodatabase.IFeatureCursor
        Dim pFeat As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pGeoDS As ESRI.ArcGIS.Geodatabase.IGeoDataset
        Dim pQF As ESRI.ArcGIS.Geodatabase.IQueryFilter
        Dim pTmpLine As ESRI.ArcGIS.Geometry.IPolyline
        Dim pTopoOp As ESRI.ArcGIS.Geometry.ITopologicalOperator2

        Try
            pGeoDS = pFC
            pTopoOp = New ESRI.ArcGIS.Geometry.Polyline
            pGeomBag.SpatialReference = pGeoDS.SpatialReference
            pGeomColl = pGeomBag
            'make query filter
            pQF = New ESRI.ArcGIS.Geodatabase.QueryFilter
            ' Single quotes are doubled, so an ID like O'Brien becomes 'O''Brien' and stays a
            ' single SQL string literal.
            pQF.WhereClause = "ReachCode = '" & Replace(pRtID, "'", "''") & "'"
            ' Passing False requests a non-recycling cursor, so each NextFeature call returns a
            ' separate feature object.
            pFCur = pFC.Search(pQF, False)

            pFeat = pFCur.NextFeature
            Do While Not pFeat Is Nothing
                ' ShapeCopy gives each bag entry its own geometry rather than the feature's shape
                ' itself.
                pTmpLine = pFeat.ShapeCopy
                'Add pTmpLine to the geometry bag to create the dissolved line
                pGeomColl.AddGeometry(pTmpLine, Missing.Value, Missing.Value)
                pFeat = pFCur.NextFeature
            Loop

            ' If no feature matched, the bag is empty and the union produces an empty polyline
            ' rather than Nothing.
            pTopoOp.ConstructUnion(pGeomBag)
            ' Clearing IsKnownSimple makes Simplify actually process the union, merging the
            ' overlapping and touching segments of the pieces.
            pTopoOp.IsKnownSimple_2 = False
            pTopoOp.Simplify()
            pTmpLine = pTopoOp

            GetHEMRouteGeometry = pTmpLine

        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
            Return Nothing
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
            Return Nothing
        Finally
            ' The cursor reference is dropped and a collection is forced, so the COM cursor can be
            ' released on both the success and the error path.
            pFCur = Nothing
            System.GC.Collect()
        End Try

    End Function

    Private Function FindFieldCase(ByVal Name As String, _
                                 ByVal OClassOrFCLass As Object) As ESRI.ArcGIS.Geodatabase.IField
    End Function

End Module
