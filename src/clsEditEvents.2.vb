Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor

<Guid("91F5A898-3A5F-4047-955D-9DC75641F3A6")> <ComClass(clsEditEvents.ClassId, clsEditEvents.InterfaceId, clsEditEvents.EventsId)> _
Partial Public Class clsEditEvents
    Implements IExtension
    'Declaration for an event handler for capturing "stop editing" edit event.
#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registering under the editor extension category lets the editor create this class and pass
    ''' itself to Startup as initializationData.
    ''' </summary>
    <ComRegisterFunction()> _
    Shared Sub Reg(ByVal regKey As String)
        'Register the class as an editor extension
        EditorExtensions.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Shared Sub Unreg(ByVal regKey As String)
        'Unregister the class as an editor extension
        EditorExtensions.Unregister(regKey)
    End Sub
#End Region
    Public Const ClassId As String = "91F5A898-3A5F-4047-955D-9DC75641F3A6"
    Public Const InterfaceId As String = "730DF345-72B1-43AF-8C48-143888E729AA"
    Public Const EventsId As String = "12C9F63E-55A5-4247-B4C3-3D9EC872ACC5"

    Sub New()
        m_bHEM = False
    End Sub


    Private Property IsHEM() As Boolean
        Get
            Return m_bIsHEM
        End Get
        Set(ByVal Value As Boolean)
            m_bIsHEM = Value
        End Set
    End Property

    Public ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "HEM"
        End Get
    End Property

    ''' <summary>
    ''' Only acts when handed an IEditor. Nothing or any other object leaves the extension with no
    ''' editor and no edit events hooked.
    ''' </summary>
    Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
        Try
            If initializationData Is Nothing Then Exit Sub
            'Initialize the focus map and new editor
            If TypeOf initializationData Is IEditor Then
                m_pEditor = initializationData
                ' m_pApp stays Nothing unless the editor's parent is an ArcMap application. The
                ' start and stop handlers use m_pApp for command bar lookups.
                If TypeOf m_pEditor.Parent Is IMxApplication Then
                    m_pApp = m_pEditor.Parent
                    Application = m_pApp

                End If

                'set the global class variable equal to the editorEvents_Editor
                EditorEvents = m_pEditor

                'Call a procedure to get and set the events that are desired
                'to be captured.
                m_bSaved = False
                ' A True value makes the next OnStartEditing run its full setup. It is cleared
                ' there and set again only on a stop not flagged as a save.
                m_bNewStart = True
                m_bIsHEM = False
                SetupEvents()

            End If


        Catch localException As System.Runtime.InteropServices.COMException
            showErrorMessage(True, localException, "COM Error.")


        Catch localException As System.Exception
            showErrorMessage(True, localException, "HEM Error")

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Assigning Nothing to the WithEvents fields detaches their handlers, so no edit events reach
    ''' this instance after shutdown.
    ''' </summary>
    Public Sub Shutdown() Implements IExtension.Shutdown
        Try
            'Used to clean any resources used by the extensions when editor is being shut
            'down
            m_bHEM = False
            m_pApp = Nothing
            m_pEditor = Nothing
            EditorEvents = Nothing
            EditorEvents2 = Nothing

        Catch localException As System.Exception

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Keeps only the most recently created feature. Non-feature objects leave NewHEMFeat
    ''' unchanged.
    ''' </summary>
    Private Sub EditorEvents_OnCreateFeature(ByVal obj As ESRI.ArcGIS.Geodatabase.IObject) Handles EditorEvents.OnCreateFeature
        'if a feature has been created then set the global variable for it
        If TypeOf obj Is IFeature Then

            NewHEMFeat = obj

        End If

    End Sub

    Private Sub EditorEvents_OnStartEditing() Handles EditorEvents.OnStartEditing
        Try

            ' Setup runs only while m_bNewStart is True. A stop flagged by m_bSaved leaves it
            ' False, so the next start skips tasks, targets, the dictionary and auto-started
            ' commands.
            If m_bNewStart = True Then

                If mUCEditTask Is Nothing Then

                    Dim pCommandBar As ESRI.ArcGIS.Framework.CommandBar
                    Dim pCmdBars As ESRI.ArcGIS.Framework.CommandBars
                    Dim pUID As UID

                    pUID = New UID
                    pUID.Value = "DORDEZO.clsToolbarHEM"
                    pCmdBars = m_pApp.Document.CommandBars
                    pCommandBar = pCmdBars.Find(pUID, False, False)
                End If

                ' Tasks and targets are loaded before the dictionary, application and edit
                ' workspace are set.
                LoadEditTasks()

                'set up targets
                LoadEditTargets("POINT")

                'create a new HEM object that reflects the current target
                m_HEMDict = New clsHEMObjectsDict
                GetHEMApp = m_pApp

                EditWorkspace = m_pEditor.EditWorkspace
                'Reset the FeatSrcIDIsSet boolean so the dialog will come up again the first 
                'time the user tries to snap/created a new event after starting an edit session
                SrcFeatIdIsSet = False

                'Reset the CalcSrcFeatID boolean so that if no target cont fc is set up or
                'there are no records in the track table for the current workspace the calculation
                'button won't come back on checked

                CalcSrcFeatID = False

                ' Cleared before the early exits below, so a remote or untracked workspace still
                ' counts as started.
                m_bNewStart = False

                'This boolean variable reflects whether the ReachSummary table error for 
                'Enterprise Geodatabases has been shown to the user and should not be 
                'displayed repeatedly after that point even though a refresh occurs repeatedly
                m_blnReachSMDateTableErrorShown = False

                MetadataSessionON = False

                ' Everything above has already run. The exits here only skip auto-starting the
                ' source-ID and metadata commands, for remote database workspaces or workspaces
                ' with no track table.
                If EditWorkspace.Type = ESRI.ArcGIS.Geodatabase.esriWorkspaceType.esriRemoteDatabaseWorkspace Then Exit Sub

                If GetHEMTrackTable(EditWorkspace, Nothing, False) Is Nothing Then Exit Sub

                ' ImportQCIsOn being True suppresses both auto-started commands.
                If ToggleSrcFtrAutoStart = True And ImportQCIsOn = False Then

                    Dim pCmd As ESRI.ArcGIS.Framework.ICommandItem
                    Dim pUidSetSrcFeat As UID

                    pUidSetSrcFeat = New UID
                    pUidSetSrcFeat.Value = "DORDEZO.clsCmdSetSrcFeatID"
                    pUidSetSrcFeat.SubType = 1 'Command Item Type
                    pCmd = m_pApp.Document.CommandBars.Find((pUidSetSrcFeat), False, False)
                    If Not pCmd Is Nothing Then
                        ' OnStopEditing executes this same command again while CalcSrcFeatID is
                        ' True.
                        pCmd.Execute()
                    End If
                    pCmd = Nothing
                    pUidSetSrcFeat = Nothing

                End If

                'start metadata button if MetadataAutoStart is True
                If MetadataAutoStart = True And ImportQCIsOn = False Then

                    Dim pCmd As ESRI.ArcGIS.Framework.ICommandItem
                    Dim pUIDMetadata As UID

                    pUIDMetadata = New UID
                    pUIDMetadata.Value = "DORDEZO.clsMetadataCmds"
                    pUIDMetadata.SubType = 1 'Command Item Type
                    pCmd = m_pApp.Document.CommandBars.Find((pUIDMetadata), False, False)
                    If Not pCmd Is Nothing Then
                        ' OnStopEditing executes this command again while MetadataSessionON is
                        ' True.
                        pCmd.Execute()
                    End If
                    pCmd = Nothing
                    pUIDMetadata = Nothing

                End If
            End If

        Catch localException As System.Exception

        End Try
    End Sub


    ''' <summary>
    ''' A stop flagged by m_bSaved only clears the flag. Any other stop resets session state and
    ''' executes the source-ID or metadata command again if still active. The dictionary is cleared
    ''' on both paths.
    ''' </summary>
    Private Sub EditorEvents_OnStopEditing(ByVal Save As Boolean) Handles EditorEvents.OnStopEditing
        Try
            If m_bSaved = True Then
                ' Do Nothing if we program stop editing because we are saving edits
                m_bSaved = False
            Else
                m_bNewStart = True
                m_bIsHEM = False
                'This boolean variable reflects whether the ReachSummary table error for 
                'Enterprise Geodatabases has been shown to the user and should not be 
                'displayed repeatedly after that point even though a refresh occurs repeatedly
                m_blnReachSMDateTableErrorShown = False

                'if the CalcSrcFeatID Then it is in unchecked state.
                'CalcSrcFeatID is checked state when the Set Src Feat ID button is clicked and unchecked
                'when Cancel button is clicked on the SetSrcFeatID form

                If CalcSrcFeatID = True Then
                    Dim pCmd As ESRI.ArcGIS.Framework.ICommandItem
                    Dim pUidSetSrcFeat As UID

                    pUidSetSrcFeat = New UID
                    pUidSetSrcFeat.Value = "DORDEZO.clsCmdSetSrcFeatID"
                    pCmd = m_pApp.Document.CommandBars.Find((pUidSetSrcFeat), False, False)
                    If Not pCmd Is Nothing Then
                        pCmd.Execute()
                    End If
                    pCmd = Nothing
                    pUidSetSrcFeat = Nothing

                End If

                If MetadataSessionON = True Then
                    Dim pCmd As ESRI.ArcGIS.Framework.ICommandItem
                    Dim pUIDMetadata As UID

                    pUIDMetadata = New UID
                    pUIDMetadata.Value = "DORDEZO.clsMetadataCmds"
                    pUIDMetadata.SubType = 1 'Command Item Type
                    pCmd = m_pApp.Document.CommandBars.Find((pUIDMetadata), False, False)
                    If Not pCmd Is Nothing Then
                        pCmd.Execute()
                    End If
                    pCmd = Nothing
                    pUIDMetadata = Nothing
                End If

                ' Cleared only on the unsaved path, after the metadata command has run.
                MetaIDTab = Nothing
            End If

            ' Runs on both the saved and unsaved paths, so m_HEMDict is Nothing after every stop.
            Try
                'clear up the global dictionary object that stores extracted HEM dataset properties
                If m_HEMDict IsNot Nothing Then
                    m_HEMDict.RemoveAll()
                    m_HEMDict = Nothing
                End If


            Catch localException As System.Exception

            End Try

        Catch localException As System.Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets the flag that makes the next OnStopEditing skip its session reset.
    ''' </summary>
    Private Sub OnSaveEdits()
        Try
            m_bSaved = True     ' have pressed the save edits toolbar button

        Catch localException As System.Exception

        End Try
    End Sub

End Class
