' Builds one reach from a series of links: the first merged link sets the reach code, geometry and
' measure range, and each later link adds its polyline parts and can widen that range.
Option Strict Off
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

Public Class clsReach


    'Name:  ClsReach
    '
    'Purpose: Class to define a reach.
    '

    Public ReachCode As String
    Public FMeas As Double
    Public TMeas As Double
    Public ReachSMDate As System.DateTime
    Public Geometry As IGeometry


    Public Sub Merge(ByVal pLink As clsLink)
        Try
            If Geometry Is Nothing Then
                Geometry = Clone(pLink.Polyline)
                ' The reach code comes only from the first link; later links do not change it.
                ReachCode = pLink.ReachCode
                FMeas = pLink.FMeasure
                TMeas = pLink.TMeasure
            Else
                Dim pGeomColl As IGeometryCollection
                ' This is a late-bound cast under Option Strict Off, so it fails at run time if
                ' Geometry does not support IGeometryCollection.
                pGeomColl = Geometry
                pGeomColl.AddGeometryCollection(pLink.Polyline)
                ' The range only ever widens: merging a link measured 20–35 into a reach holding
                ' 30–50 gives 20–50.
                If pLink.FMeasure < FMeas Then
                    FMeas = pLink.FMeasure
                End If
                If pLink.TMeasure > TMeas Then
                    TMeas = pLink.TMeasure
                End If
            End If
        Catch myCOMex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, myCOMex, "COM Error.")
        Catch myEX As Exception
            showErrorMessage(True, myEX, "HEM Error")
        Finally
        End Try
    End Sub


End Class
