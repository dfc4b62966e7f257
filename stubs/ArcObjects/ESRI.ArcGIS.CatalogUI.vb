' Stand-in for the ArcGIS host's ESRI.ArcGIS.CatalogUI library (not the host's code).
Namespace ESRI.ArcGIS.CatalogUI

    ''' <summary>The ArcCatalog application as seen by the catalog.</summary>
    Public Interface IGxApplication
        ReadOnly Property SelectedObject() As ESRI.ArcGIS.Catalog.IGxObject
        ReadOnly Property Selection() As ESRI.ArcGIS.Catalog.IGxSelection
    End Interface

    Public Interface IGxDialog
        Property AllowMultiSelect() As Boolean
        Property ButtonCaption() As String
        Property Name() As String
        Property ObjectFilter() As ESRI.ArcGIS.Catalog.IGxObjectFilter
        Property RememberLocation() As Boolean
        Property Title() As String
        Function DoModalOpen(ByVal parentWindow As Integer, ByRef selection As ESRI.ArcGIS.Catalog.IEnumGxObject) As Boolean
    End Interface

    Public Interface ISpatialReferenceDialog
        Function DoModalCreate(ByVal allowModification As Boolean, ByVal isZEnabled As Boolean, ByVal isMEnabled As Boolean, ByVal hWnd As Integer) As ESRI.ArcGIS.Geometry.ISpatialReference
    End Interface

    ''' <summary>The catalog's open dialog; its settings are plain values, showing it needs the host.</summary>
    Public Class GxDialog
        Implements IGxDialog

        Public Property AllowMultiSelect() As Boolean Implements IGxDialog.AllowMultiSelect
        Public Property ButtonCaption() As String Implements IGxDialog.ButtonCaption
        Public Property Name() As String Implements IGxDialog.Name
        Public Property ObjectFilter() As ESRI.ArcGIS.Catalog.IGxObjectFilter Implements IGxDialog.ObjectFilter
        Public Property RememberLocation() As Boolean Implements IGxDialog.RememberLocation
        Public Property Title() As String Implements IGxDialog.Title

        Public Function DoModalOpen(ByVal parentWindow As Integer, ByRef selection As ESRI.ArcGIS.Catalog.IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            Throw New NotImplementedException("GxDialog.DoModalOpen")
        End Function
    End Class

    ''' <summary>The host's dialog for choosing or creating a spatial reference.</summary>
    Public Class SpatialReferenceDialog
        Implements ISpatialReferenceDialog

        Public Function DoModalCreate(ByVal allowModification As Boolean, ByVal isZEnabled As Boolean, ByVal isMEnabled As Boolean, ByVal hWnd As Integer) As ESRI.ArcGIS.Geometry.ISpatialReference Implements ISpatialReferenceDialog.DoModalCreate
            Throw New NotImplementedException("SpatialReferenceDialog.DoModalCreate")
        End Function
    End Class

End Namespace
