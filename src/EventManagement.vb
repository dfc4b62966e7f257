Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Windows.Forms
Imports ESRI.ArcGIS.esriSystem

''' <summary>
''' Holds no fields, so its four public methods, each taking no arguments and returning nothing,
''' share no state and can be called in any order.
''' </summary>
Public Class EventManagement

    Public Sub ValidateEventTable()

    End Sub

    Public Sub EventTableManager()

    End Sub

    Public Sub EventRefresh()

    End Sub

    Public Sub CheckContinuousMeasures()

    End Sub
End Class
