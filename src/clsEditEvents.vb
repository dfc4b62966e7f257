' Hooks an ArcMap editor extension into the editor's session lifecycle. Startup keeps the editor
' and application, attaches the Handles methods through the WithEvents field and attaches
' OnSaveEdits through SetupEvents. The first start of a session loads edit tasks and targets,
' creates a fresh HEM dictionary, resets shared module flags and, for non-remote workspaces with a
' tracking table, may run two commands. A save sets m_bSaved, so the next stop only clears that
' flag. Any other stop re-arms the one-time setup and runs the same commands again if their
' session flags are set. Every stop empties the dictionary.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs

<ComClass("91F5A898-3A5F-4047-955D-9DC75641F3A6", "730DF345-72B1-43AF-8C48-143888E729AA", "12C9F63E-55A5-4247-B4C3-3D9EC872ACC5")> _
Partial Public Class clsEditEvents
    Implements IExtension
    ''' <summary>
    ''' Backing field for IsHEM; Startup and any stop not preceded by a save set it back to False.
    ''' </summary>
    Private m_bIsHEM As Boolean
    ''' <summary>
    ''' In the shown code this is only ever set to False, by the constructor and by Shutdown.
    ''' </summary>
    Private m_bHEM As Boolean
    Private m_pApp As IApplication
    Private m_pEditor As IEditor
    ''' <summary>
    ''' Because the field is WithEvents, assigning the editor to it in Startup attaches every
    ''' Handles method below, and setting it to Nothing in Shutdown detaches them.
    ''' </summary>
    Private WithEvents EditorEvents As Editor
    ''' <summary>
    ''' Holds the editor cast to IEditEvents_Event so OnSaveEdits can be attached with AddHandler
    ''' and later removed through the same reference.
    ''' </summary>
    Private EditorEvents2 As IEditEvents_Event
    Private m_pTT As ITaskTool
    ''' <summary>
    ''' Set by OnSaveEdits and cleared by the next OnStopEditing, which then skips its
    ''' end-of-session reset.
    ''' </summary>
    Private m_bSaved As Boolean
    ''' <summary>
    ''' True means the next OnStartEditing runs its one-time setup; set by Startup and by any stop
    ''' that does not follow a save.
    ''' </summary>
    Private m_bNewStart As Boolean

#Region "COM_Registration"
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        ' Registers the class in the editor extension category, so the ArcMap editor creates it
        ' and calls Startup.
        EditorExtensions.Register(regKey)
    End Sub
    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        EditorExtensions.Unregister(regKey)
    End Sub
#End Region

#Region " Custom Properties "
    Public Sub New()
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
#End Region

    Public ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "HEM"
        End Get
    End Property

    ''' <summary>
    ''' The editor passes itself as initializationData; Nothing or any other object leaves the
    ''' extension idle, with no events attached.
    ''' </summary>
    Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
        Try
            If initializationData Is Nothing Then Exit Sub
            If TypeOf initializationData Is IEditor Then
                m_pEditor = initializationData
                ' m_pApp and the shared Application are set only when the editor's parent is an
                ' ArcMap application; the start and stop handlers read m_pApp.
                If TypeOf m_pEditor.Parent Is IMxApplication Then
                    m_pApp = m_pEditor.Parent
                    Application = m_pApp
                End If
                ' This assignment is what connects the Handles clauses to this editor.
                EditorEvents = CType(m_pEditor, Editor)
                m_bSaved = False
                m_bNewStart = True
                m_bIsHEM = False

                ' Runs after m_pEditor is set, because SetupEvents casts that field.
                SetupEvents()
            End If
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    Public Sub Shutdown() Implements IExtension.Shutdown
        Try
            m_bHEM = False

            m_pApp = Nothing
            m_pEditor = Nothing
            ' Setting the WithEvents field to Nothing detaches all of its Handles methods.
            EditorEvents = Nothing
            EditorEvents2 = Nothing
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Only features are kept in the shared NewHEMFeat; a non-feature row leaves the previous value
    ''' in place.
    ''' </summary>
    Private Sub EditorEvents_OnCreateFeature(ByVal obj As ESRI.ArcGIS.Geodatabase.IObject) Handles EditorEvents.OnCreateFeature
        If TypeOf obj Is IFeature Then
            NewHEMFeat = obj
        End If
    End Sub

    Private Sub EditorEvents_OnStartEditing() Handles EditorEvents.OnStartEditing
        Dim pCmdBars As CommandBars
        Dim uid As UID
        Dim cmdItem As ICommandItem

        Try
            'Check to see if is new start
            If m_bNewStart = True Then
                If mdlShared.mUCEditTask Is Nothing Then
                    uid = New UID()
                    uid.Value = "DORDEZO.clsToolbarHEM"
                    pCmdBars = m_pApp.Document.CommandBars
                    pCmdBars.Find(uid, False, False)
                End If
                LoadEditTasks()
                LoadEditTargets("POINT")
                ' Each session gets a new dictionary; OnStopEditing empties it and sets it to
                ' Nothing.
                m_HEMDict = New clsHEMObjectsDict
                GetHEMApp = m_pApp
                EditWorkspace = m_pEditor.EditWorkspace
                SrcFeatIdIsSet = False
                CalcSrcFeatID = False
                m_bNewStart = False
                m_blnReachSMDateTableErrorShown = False
                MetadataSessionON = False
                'This code starts the button commands
                If EditWorkspace.Type <> esriWorkspaceType.esriRemoteDatabaseWorkspace Then
                    If Not GetHEMTrackTable(EditWorkspace, Nothing, False) Is Nothing Then
                        If ToggleSrcFtrAutoStart And Not ImportQCIsOn Then
                            uid = New UID
                            uid.Value = "DORDEZO.clsCmdSetSrcFeatID"
                            ' The command has no subtypes, so the UID carries none. With noCreate
                            ' False, Find returns the item even when it sits on no toolbar.
                            cmdItem = m_pApp.Document.CommandBars.Find(uid, False, False)
                            If Not cmdItem Is Nothing Then cmdItem.Execute()
                            cmdItem = Nothing
                            uid = Nothing
                        End If
                        If MetadataAutoStart And Not ImportQCIsOn Then
                            uid = New UID
                            uid.Value = "DORDEZO.clsMetadataCmds"
                            ' SubType 1 picks the first command of the multi-item command
                            ' registered under this ProgID.
                            uid.SubType = 1
                            cmdItem = m_pApp.Document.CommandBars.Find(uid, False, False)
                            If Not cmdItem Is Nothing Then cmdItem.Execute()
                            cmdItem = Nothing
                            uid = Nothing
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Example: a save followed by a stop finds m_bSaved True, so only that flag is cleared and
    ''' m_bNewStart stays False; a later stop with no save does the full reset.
    ''' </summary>
    Private Sub EditorEvents_OnStopEditing(ByVal Save As Boolean) Handles EditorEvents.OnStopEditing
        Dim uid As UID
        Dim cmdItem As ICommandItem

        Try

            If m_bSaved = True Then
                m_bSaved = False
            Else
                m_bNewStart = True
                m_bIsHEM = False
                m_blnReachSMDateTableErrorShown = False

                ' CalcSrcFeatID and MetadataSessionON mark commands that are running, so the same
                ' command is executed again when the session ends.
                If CalcSrcFeatID Then
                    uid = New UID
                    uid.Value = "DORDEZO.clsCmdSetSrcFeatID"
                    cmdItem = m_pApp.Document.CommandBars.Find(uid, False, False)
                    If Not cmdItem Is Nothing Then cmdItem.Execute()
                    cmdItem = Nothing
                    uid = Nothing
                End If

                If MetadataSessionON Then
                    uid = New UID
                    uid.Value = "DORDEZO.clsMetadataCmds"
                    uid.SubType = 1
                    cmdItem = m_pApp.Document.CommandBars.Find(uid, False, False)
                    If Not cmdItem Is Nothing Then cmdItem.Execute()
                    cmdItem = Nothing
                    uid = Nothing
                End If
                MetaIDTab = Nothing
            End If

            ' Runs on every stop, saved or not; the inner Try keeps a failure here from reaching
            ' the outer handler.
            Try
                If Not m_HEMDict Is Nothing Then
                    m_HEMDict.RemoveAll()
                    m_HEMDict = Nothing
                End If
            Catch ex As Exception

            End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Hooks the editor events that have no Handles clause: OnSaveEdits, reached through the
    ''' editor's IEditEvents_Event. A handler left from an earlier Startup is removed first, so
    ''' each save is counted once.
    ''' </summary>
    Private Sub SetupEvents()
        Try
            If Not EditorEvents2 Is Nothing Then
                RemoveHandler EditorEvents2.OnSaveEdits, AddressOf OnSaveEdits
            End If
            EditorEvents2 = CType(m_pEditor, IEditEvents_Event)
            AddHandler EditorEvents2.OnSaveEdits, AddressOf OnSaveEdits
        Catch ex As COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

    ''' <summary>
    ''' Only sets the flag; OnStopEditing reads and clears it.
    ''' </summary>
    Private Sub OnSaveEdits()
        Try
            m_bSaved = True
        Catch ex As Exception

        End Try
    End Sub

End Class
