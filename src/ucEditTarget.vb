Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' The edit-target combo that the toolbar embeds through clsCmdEditTarget (IToolControl.hWnd).
''' LoadEditTargets fills it with the browse names of the editable event layers.
''' </summary>
Public Class ucEditTarget

    Private m_pCompletionNotify As ICompletionNotify

    ''' <summary>
    ''' Handed over by the toolbar in IToolControl.OnFocus, to tell it when the user is done.
    ''' </summary>
    Public Property CompletionNotify() As ICompletionNotify
        Get
            Return m_pCompletionNotify
        End Get
        Set(ByVal value As ICompletionNotify)
            m_pCompletionNotify = value
        End Set
    End Property

    ''' <summary>
    ''' A chosen target is kept in PreviousTarget (LoadEditTargets selects it again when it still
    ''' qualifies), its shape type in CurrTargetShapeType (read by the split and select tools), and
    ''' its layer becomes the editor's current layer (read by the area split routines). The blank
    ''' entry LoadEditTargets adds when no layer qualifies changes nothing.
    ''' </summary>
    Private Sub cboEditTarget_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboEditTarget.SelectedIndexChanged
        Try
            Dim sTarget As String = CStr(cboEditTarget.SelectedItem) & ""
            If Trim(sTarget) = "" Then Exit Sub

            PreviousTarget = sTarget

            Dim pUID As New UID
            pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
            Dim pEditor As IEditor = Application.FindExtensionByCLSID(pUID)
            Dim pFLayer As IFeatureLayer = FindTargetLayer(pEditor, sTarget)
            If pFLayer Is Nothing Then Exit Sub

            CurrTargetShapeType = pFLayer.FeatureClass.ShapeType
            Dim pEditLayers As IEditLayers = pEditor
            pEditLayers.SetCurrentLayer(pFLayer, 0)
            ' The choice is made: the host takes the focus back.
            If Not m_pCompletionNotify Is Nothing Then m_pCompletionNotify.SetComplete()
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' The editable feature layer of the editor's map whose class has the browse name the combo
    ''' shows (the same layers LoadEditTargets walks), or Nothing.
    ''' </summary>
    Private Function FindTargetLayer(ByVal pEditor As IEditor, ByVal sTarget As String) As IFeatureLayer
        Dim pUID As New UID
        pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
        Dim pEditLayers As IEditLayers = pEditor
        Dim pLayers As IEnumLayer = pEditor.Map.Layers(pUID, True)
        pLayers.Reset()
        Dim pLayer As ILayer = pLayers.Next
        Do Until pLayer Is Nothing
            If pLayer.Valid Then
                Dim pFLayer As IFeatureLayer = pLayer
                If pEditLayers.IsEditable(pFLayer) Then
                    Dim pDataset As IDataset = pFLayer.FeatureClass
                    If pDataset.BrowseName = sTarget Then Return pFLayer
                End If
            End If
            pLayer = pLayers.Next
        Loop
        Return Nothing
    End Function

End Class
