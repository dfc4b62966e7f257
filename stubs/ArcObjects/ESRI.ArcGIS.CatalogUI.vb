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

    ''' <summary>
    ''' The catalog's open dialog: a small form asking for a geodatabase file (typed or browsed to);
    ''' with a filter picking datasets (tables, feature classes, routes) it lists the matching datasets
    ''' of that geodatabase to choose from. A filter picking geodatabases returns the geodatabase.
    ''' </summary>
    Public Class GxDialog
        Implements IGxDialog

        Private Shared s_lastLocation As String = ""

        Public Property AllowMultiSelect() As Boolean Implements IGxDialog.AllowMultiSelect
        Public Property ButtonCaption() As String = "Open" Implements IGxDialog.ButtonCaption
        Public Property Name() As String Implements IGxDialog.Name
        Public Property ObjectFilter() As ESRI.ArcGIS.Catalog.IGxObjectFilter Implements IGxDialog.ObjectFilter
        Public Property RememberLocation() As Boolean Implements IGxDialog.RememberLocation
        Public Property Title() As String Implements IGxDialog.Title

        ''' <summary>The form's controls, named so that a caller (or a test) can fill them.</summary>
        Public Const PathBoxName As String = "txtPath"
        Public Const ListName As String = "lstDatasets"

        ''' <summary>Shows the dialog; True with the chosen catalog objects in selection when the button
        ''' is pressed on a valid choice, False when cancelled.</summary>
        Public Function DoModalOpen(ByVal parentWindow As Integer, ByRef selection As ESRI.ArcGIS.Catalog.IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            Dim pKind As ESRI.ArcGIS.Catalog.IGxFilterKind = TryCast(ObjectFilter, ESRI.ArcGIS.Catalog.IGxFilterKind)
            Dim bDatabase As Boolean = pKind IsNot Nothing AndAlso pKind.PicksDatabase
            Dim lChosen As List(Of ESRI.ArcGIS.Catalog.IGxObject) = Nothing

            Using frm As New Form, lbl As New Label, txt As New TextBox, btnBrowse As New Button, lst As New ListBox, btnOK As New Button, btnCancel As New Button
                frm.Text = If(Title, "")
                frm.FormBorderStyle = FormBorderStyle.FixedDialog
                frm.MinimizeBox = False
                frm.MaximizeBox = False
                frm.ShowInTaskbar = False
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.ClientSize = New Size(420, If(bDatabase, 80, 260))
                lbl.Text = If(pKind Is Nothing, "Geodatabase:", "Geodatabase (" & pKind.Description & "):")
                lbl.SetBounds(10, 10, 400, 16)
                txt.Name = PathBoxName
                txt.SetBounds(10, 28, 320, 20)
                If RememberLocation Then txt.Text = s_lastLocation
                btnBrowse.Text = "Browse..."
                btnBrowse.SetBounds(335, 27, 75, 23)
                lst.Name = ListName
                lst.SetBounds(10, 56, 400, 160)
                lst.Visible = Not bDatabase
                lst.SelectionMode = If(AllowMultiSelect, SelectionMode.MultiExtended, SelectionMode.One)
                btnOK.Text = If(String.IsNullOrEmpty(ButtonCaption), "Open", ButtonCaption)
                btnOK.SetBounds(250, frm.ClientSize.Height - 30, 75, 23)
                btnCancel.Text = "Cancel"
                btnCancel.DialogResult = DialogResult.Cancel
                btnCancel.SetBounds(335, frm.ClientSize.Height - 30, 75, 23)
                frm.Controls.AddRange(New Control() {lbl, txt, btnBrowse, lst, btnOK, btnCancel})
                frm.AcceptButton = btnOK
                frm.CancelButton = btnCancel

                AddHandler txt.TextChanged, Sub() If Not bDatabase Then FillList(lst, txt.Text, pKind)
                AddHandler btnBrowse.Click,
                    Sub()
                        Using dlg As New OpenFileDialog
                            dlg.Title = frm.Text
                            dlg.Filter = "Geodatabases (*.mdb;*.gdb)|*.mdb;*.gdb|All files (*.*)|*.*"
                            If dlg.ShowDialog(frm) = DialogResult.OK Then txt.Text = dlg.FileName
                        End Using
                    End Sub
                AddHandler btnOK.Click,
                    Sub()
                        Dim lObjects As List(Of ESRI.ArcGIS.Catalog.IGxObject) = Chosen(txt.Text, lst, bDatabase)
                        If lObjects Is Nothing Then
                            MsgBox(If(bDatabase, "Choose a geodatabase.", "Choose a dataset."), MsgBoxStyle.Exclamation, frm.Text)
                        Else
                            frm.DialogResult = DialogResult.OK
                        End If
                    End Sub
                If Not bDatabase Then FillList(lst, txt.Text, pKind)

                If frm.ShowDialog() <> DialogResult.OK Then Return False
                lChosen = Chosen(txt.Text, lst, bDatabase)
                If lChosen Is Nothing Then Return False
                If RememberLocation Then s_lastLocation = txt.Text
            End Using
            selection = New ESRI.ArcGIS.Catalog.EnumGxObject(lChosen)
            Return True
        End Function

        ''' <summary>The workspace the path names (a geodatabase file, or a folder), through the
        ''' geodatabase factory; Nothing when there is none.</summary>
        Private Shared Function OpenWorkspace(ByVal sPath As String) As ESRI.ArcGIS.Geodatabase.IWorkspace
            sPath = If(sPath, "").Trim()
            If sPath = "" Then Return Nothing
            Try
                Return New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory().OpenFromFile(sPath, 0)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>Lists the datasets of the workspace that the filter shows (all tables and feature
        ''' classes without a filter).</summary>
        Private Shared Sub FillList(ByVal lst As ListBox, ByVal sPath As String, ByVal pKind As ESRI.ArcGIS.Catalog.IGxFilterKind)
            lst.Items.Clear()
            Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace = OpenWorkspace(sPath)
            If pWorkspace Is Nothing Then Return
            ' Every table and feature class, those inside feature datasets too (the host browses
            ' into a feature dataset).
            For Each pDataset As ESRI.ArcGIS.Geodatabase.IDataset In CType(pWorkspace, ESRI.ArcGIS.Geodatabase.Workspace).Classes
                If pKind Is Nothing OrElse pKind.Shows(pDataset) Then lst.Items.Add(New ESRI.ArcGIS.Catalog.GxDataset(pDataset))
            Next
        End Sub

        ''' <summary>The objects chosen: the geodatabase, or the datasets selected in the list; Nothing
        ''' when there is no valid choice.</summary>
        Private Shared Function Chosen(ByVal sPath As String, ByVal lst As ListBox, ByVal bDatabase As Boolean) As List(Of ESRI.ArcGIS.Catalog.IGxObject)
            Dim lObjects As New List(Of ESRI.ArcGIS.Catalog.IGxObject)
            If bDatabase Then
                ' A personal geodatabase is a local database workspace (not a folder).
                Dim pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace = OpenWorkspace(sPath)
                If pWorkspace Is Nothing OrElse pWorkspace.Type <> ESRI.ArcGIS.Geodatabase.esriWorkspaceType.esriLocalDatabaseWorkspace Then Return Nothing
                lObjects.Add(New ESRI.ArcGIS.Catalog.GxDatabase(pWorkspace))
            Else
                For Each o As Object In lst.SelectedItems
                    lObjects.Add(CType(o, ESRI.ArcGIS.Catalog.IGxObject))
                Next
                If lObjects.Count = 0 Then Return Nothing
            End If
            Return lObjects
        End Function
    End Class

    ''' <summary>The host's dialog for choosing a spatial reference: a small form listing the
    ''' geographic coordinate systems the spatial reference environment makes.</summary>
    Public Class SpatialReferenceDialog
        Implements ISpatialReferenceDialog

        Public Const ListName As String = "cboSystems"

        ''' <summary>The system chosen (made by SpatialReferenceEnvironment); Nothing when cancelled.
        ''' Z and M settings are not kept by the stand-in's spatial references.</summary>
        Public Function DoModalCreate(ByVal allowModification As Boolean, ByVal isZEnabled As Boolean, ByVal isMEnabled As Boolean, ByVal hWnd As Integer) As ESRI.ArcGIS.Geometry.ISpatialReference Implements ISpatialReferenceDialog.DoModalCreate
            Using frm As New Form, cbo As New ComboBox, btnOK As New Button, btnCancel As New Button
                frm.Text = "Spatial Reference Properties"
                frm.FormBorderStyle = FormBorderStyle.FixedDialog
                frm.MinimizeBox = False
                frm.MaximizeBox = False
                frm.ShowInTaskbar = False
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.ClientSize = New Size(320, 70)
                cbo.Name = ListName
                cbo.DropDownStyle = ComboBoxStyle.DropDownList
                cbo.SetBounds(10, 10, 300, 21)
                For Each sName As String In [Enum].GetNames(GetType(ESRI.ArcGIS.Geometry.esriSRGeoCSType))
                    cbo.Items.Add(sName)
                Next
                If cbo.Items.Count > 0 Then cbo.SelectedIndex = 0
                btnOK.Text = "OK"
                btnOK.DialogResult = DialogResult.OK
                btnOK.SetBounds(150, 40, 75, 23)
                btnCancel.Text = "Cancel"
                btnCancel.DialogResult = DialogResult.Cancel
                btnCancel.SetBounds(235, 40, 75, 23)
                frm.Controls.AddRange(New Control() {cbo, btnOK, btnCancel})
                frm.AcceptButton = btnOK
                frm.CancelButton = btnCancel
                If frm.ShowDialog() <> DialogResult.OK OrElse cbo.SelectedItem Is Nothing Then Return Nothing
                Dim iCode As Integer = CInt([Enum].Parse(GetType(ESRI.ArcGIS.Geometry.esriSRGeoCSType), CStr(cbo.SelectedItem)))
                Return New ESRI.ArcGIS.Geometry.SpatialReferenceEnvironment().CreateGeographicCoordinateSystem(iCode)
            End Using
        End Function
    End Class

End Namespace
