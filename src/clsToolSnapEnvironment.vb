' Registers an ArcMap command that, during an edit session, sets the editor's snapping and then
' opens the snapping window. Layers whose snap agent name ends in NHDFLOWLINE snap to feature
' boundaries, and HYDRO_NET_JUNCTIONS snaps to vertices, both within 25 pixels. Enabled both
' reports whether editing is under way and is the only place m_pEditor is assigned, so
' SetSnapping, called from OnClick, depends on Enabled having been read first. Errors in
' SetSnapping go to showErrorMessage, while errors in Enabled are swallowed.
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports System.Windows.Forms
Imports System.IO

''' <summary>
''' ClassId is this command's COM identity (ComClass), by which ArcMap finds it, so it must stay
''' unchanged.
''' </summary>
<ComClass(clsToolSnapEnvironment.ClassId, clsToolSnapEnvironment.InterfaceId, clsToolSnapEnvironment.EventsId)> _
Public Class clsToolSnapEnvironment
    Inherits BaseCommand

#Region "Class Constants"
    Public Const ClassId As String = "619C86FA-E838-49FD-BF91-016758310E68"
    Public Const InterfaceId As String = "B23CEF43-F647-4E1C-B174-1DD2DA7A0D62"
    Public Const EventsId As String = "21D4519D-CDE3-4ADF-812F-9AC2235C9E9A"
#End Region

#Region "Class Member Variables"
    ''' <summary>
    ''' Assigned on every read of Enabled and used by SetSnapping without a fresh lookup, so it
    ''' stays Nothing until Enabled has run.
    ''' </summary>
    Private m_pEditor As IEditor
#End Region

#Region "Class Construction"
    Public Sub New()
        m_category = "HEM"
        m_caption = "Snap Environment"
        m_message = "Sets the default snap environment for the event management tools"
        m_toolTip = "Snap Environment"
        m_name = "HEM_Snap_Environment"

        Try
            ' GetManifestResourceStream returns Nothing when no resource has exactly this name,
            ' and the Bitmap constructor then throws an ArgumentException.
            m_bitmap = New System.Drawing.Bitmap(GetType(clsToolSnapEnvironment).Assembly.GetManifestResourceStream("DORDEZO.imgHEMSnapping.bmp"))
        Catch ex As ArgumentException
            ' Only an ArgumentException raised by the Bitmap(Stream) constructor itself clears the
            ' bitmap; any other ArgumentException is caught and ignored, leaving m_bitmap as it
            ' was.
            If ex.TargetSite.ToString = "Void .ctor(System.IO.Stream)" Then
                m_bitmap = Nothing
            End If
        End Try
    End Sub
#End Region

#Region "Overridden ESRI Base Tool Methods"
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Return

        ' A hook that is not an ArcMap application is ignored, leaving Application unset.
        If TypeOf hook Is IMxApplication Then
            Application = hook
        End If
    End Sub

    Public Overrides Sub OnClick()
        SetSnapping()
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Dim pUID As New UID
                pUID.Value = "{F8842F20-BB23-11D0-802B-0000F8037368}"
                m_pEditor = Application.FindExtensionByCLSID(pUID)
                ' Outside an edit session the command is disabled. If anything throws, the empty
                ' Catch blocks let the getter end without a Return, so it yields Boolean's
                ' default, False.
                If m_pEditor.EditState = ESRI.ArcGIS.Editor.esriEditState.esriStateNotEditing Then
                    Return False
                Else
                    Return True
                End If
            Catch ex As COMException
            Catch ex As Exception
            Finally
            End Try
        End Get
    End Property
#End Region

#Region "Class Implementation"

#Region "Class Events"
    Public Sub SetSnapping()
        Try
            Dim pSnapEnvironment As ISnapEnvironment = m_pEditor
            Dim pMap As IMap = m_pEditor.Map
            Dim lngSnapAgentLoop As Integer
            Dim pFeatureSnapAgent As IFeatureSnapAgent
            For lngSnapAgentLoop = 0 To pSnapEnvironment.SnapAgentCount - 1
                Dim sSnapAgentName As String = UCase(pSnapEnvironment.SnapAgent(lngSnapAgentLoop).Name)
                ' Names are uppercased first, so the test ignores case, and only the last 11
                ' characters are compared. For example, 'Hydro.NHDFlowline' becomes
                ' 'HYDRO.NHDFLOWLINE' and matches, while the junction agent must match its whole
                ' name.
                If Right(sSnapAgentName, 11) = "NHDFLOWLINE" Then
                    pFeatureSnapAgent = pSnapEnvironment.SnapAgent(lngSnapAgentLoop)
                    pFeatureSnapAgent.HitType = esriGeometryHitPartType.esriGeometryPartBoundary
                    ' Tolerance belongs to the whole snap environment, not to one agent, so each
                    ' match rewrites the same 25-pixel setting.
                    pSnapEnvironment.SnapToleranceUnits = esriSnapToleranceUnits.esriSnapTolerancePixels
                    pSnapEnvironment.SnapTolerance = 25
                ElseIf sSnapAgentName = "HYDRO_NET_JUNCTIONS" Then
                    pFeatureSnapAgent = pSnapEnvironment.SnapAgent(lngSnapAgentLoop)
                    pFeatureSnapAgent.HitType = esriGeometryHitPartType.esriGeometryPartVertex
                    pSnapEnvironment.SnapToleranceUnits = esriSnapToleranceUnits.esriSnapTolerancePixels
                    pSnapEnvironment.SnapTolerance = 25
                End If
            Next
            Dim pUID As New UID
            pUID.Value = "esriEditor.SnappingWindow"
            ' The snapping window is found as an editor extension and refreshed so it shows the
            ' hit types just set.
            Dim pSnapWindow As ISnappingWindow = m_pEditor.FindExtension(pUID)
            pSnapWindow.RefreshContents()
            pSnapWindow.Show()
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally

        End Try
    End Sub
#End Region
#End Region
End Class
