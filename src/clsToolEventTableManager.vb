' Adds an ArcCatalog command that opens or refreshes a modeless event table manager form for the
' geodatabase selected in the catalog tree. Enabled checks the current selection and caches any
' selected IGxDatabase in m_pGxDatabase, and OnClick reads that cached database to create the form
' once or reload it. OnClick also subscribes to catalog selection changes. From then on the
' handler keeps the form's workspace, tree and menus in step with each new selection. Enabled has
' to run before OnClick, or OnClick finds no workspace and opens nothing.
#Region "Imports"
Imports System
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
#End Region


''' <summary>
''' The three GUIDs below fix the COM identity under which the command is registered.
''' </summary>
<ComClass(clsToolEventTableManager.ClassId, clsToolEventTableManager.InterfaceId, clsToolEventTableManager.EventsId)> _
Public Class clsToolEventTableManager
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "EB6D3194-7A4D-43AA-AD51-409D4EE737B9"
    Public Const InterfaceId As String = "3B372465-A7D5-476D-9CA5-B65926383DC3"
    Public Const EventsId As String = "F31E8EDC-0665-453C-93BA-67DFFF72F95F"
#End Region

#Region "Member Variables"
    Private m_pApp As IApplication
    ''' <summary>
    ''' Written by Enabled and by the selection handler, and read by OnClick.
    ''' </summary>
    Private m_pGxDatabase As IGxDatabase
    ''' <summary>
    ''' Declared WithEvents so the Handles clause below fires; OnClick points it at the current
    ''' catalog selection.
    ''' </summary>
    Private WithEvents GxSelectionEvents As GxSelection

#End Region

#Region "class constructor"
    Public Sub New()
        MyBase.New()

        m_category = "HEM Tools" 'localizable 
        m_caption = "Event Table Manager" 'localizable text 
        m_message = "Event Table Manager"
        m_toolTip = "Event Featureclass Manager"
        m_name = "clsToolEventTableManager"

        ' If the embedded bitmap cannot be loaded, the ArgumentException is caught and the command
        ' keeps no image.
        Try
            'Add resource bitmap name
            m_bitmap = New Bitmap(GetType(clsToolEventTableManager).Assembly.GetManifestResourceStream("DORDEZO.imgHEMETManager.bmp"))
        Catch ex As System.ArgumentException
            m_bitmap = Nothing
        End Try


    End Sub
#End Region

#Region "IToolControl and IToolbarControl events; OnCreate, OnClick and OnMouseDown"
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            ' Only an ArcCatalog hook is kept; otherwise m_pApp stays Nothing, and Enabled then
            ' always returns False.
            If TypeOf hook Is ESRI.ArcGIS.ArcCatalog.Application Then
                m_pApp = CType(hook, IApplication)
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        Dim pGxApp As IGxApplication
        Dim pWorkspace As IWorkspace
        Try
            ' The application object is cast implicitly to IGxApplication.
            pGxApp = m_pApp
            GetHEMApp = m_pApp

            GxSelectionEvents = pGxApp.Selection
            ' With no cached database, pWorkspace stays Nothing and the form is neither created
            ' nor refreshed.
            If Not m_pGxDatabase Is Nothing Then
                pWorkspace = m_pGxDatabase.Workspace
            End If
            ConfigKeyword = ""
            ConfigKeySet = False
            If Not pWorkspace Is Nothing Then
                ' Only one form is made; later clicks hand it the current database and rebuild its
                ' tree instead.
                If mfrmEVTManager Is Nothing Then
                    mfrmEVTManager = New frmEventTableManager(m_pApp, pWorkspace)
                    mfrmEVTManager.m_pGxDatabaseConnected = m_pGxDatabase
                    ' Shown modeless, owned by the application's main window handle.
                    mfrmEVTManager.Show(New clsModelessDialog(m_pApp.hWnd))
                Else
                    mfrmEVTManager.m_pGxDatabaseConnected = m_pGxDatabase
                    mfrmEVTManager.LoadEventTableTree()
                    mfrmEVTManager.Activate()
                End If
            End If
            ' Lets pending window messages run so the form draws at once.
            System.Windows.Forms.Application.DoEvents()
        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim bEnable As Boolean

            Try
                bEnable = False
                ' Cleared on every evaluation so a database that is no longer selected is never
                ' reused.
                m_pGxDatabase = Nothing
                If m_pApp Is Nothing Then Exit Try

                If TypeOf m_pApp Is IGxApplication Then
                    Dim pGxApp As IGxApplication
                    Dim pGxObj As IGxObject

                    pGxApp = m_pApp
                    pGxObj = pGxApp.SelectedObject

                    If TypeOf pGxObj Is IGxDatabase Then
                        m_pGxDatabase = pGxObj
                        bEnable = True
                    End If

                Else

                End If
                ' Assigning to the property name sets the value returned; after an exception it
                ' returns False.
                Enabled = bEnable

            Catch ex As System.Runtime.InteropServices.COMException
                showErrorMessage(True, ex, "COM Error.")
            Catch ex As Exception
                showErrorMessage(True, ex, "HEM Error")
            Finally
            End Try

        End Get
    End Property

    ''' <summary>
    ''' The getter sets no value, so Checked returns the default False.
    ''' </summary>
    Public Overrides ReadOnly Property Checked() As Boolean
        Get


        End Get
    End Property
#End Region

    Private Sub GxSelectionEvents_OnSelectionChanged(ByVal Selection As ESRI.ArcGIS.Catalog.IGxSelection, ByRef initiator As Object) _
        Handles GxSelectionEvents.OnSelectionChanged

        Dim pGxApp As IGxApplication
        Dim pGxObj As IGxObject
        Dim pWorkspace As IWorkspace

        Try
            pGxApp = m_pApp
            pGxObj = pGxApp.SelectedObject

            ' When a database is selected, the open form is pointed at its workspace and its menus
            ' are enabled.
            If TypeOf pGxObj Is IGxDatabase Then
                m_pGxDatabase = pGxObj
                pWorkspace = m_pGxDatabase.Workspace

                If Not pWorkspace Is Nothing Then
                    If Not mfrmEVTManager Is Nothing Then
                        mfrmEVTManager.m_pTableHEM = Nothing
                        mfrmEVTManager.m_pGxDatabaseConnected = m_pGxDatabase
                        mfrmEVTManager.m_pWorkspace = pWorkspace
                        mfrmEVTManager.LoadEventTableTree()
                        mfrmEVTManager.menuAddNew.Enabled = True
                        mfrmEVTManager.menuDeleteMain.Enabled = True
                        mfrmEVTManager.Activate()
                    End If
                End If
            Else
                ' For any other selection, the form drops its workspace, empties its tree and
                ' disables adding and deleting.
                m_pGxDatabase = Nothing
                If Not mfrmEVTManager Is Nothing Then
                    mfrmEVTManager.m_pTableHEM = Nothing
                    mfrmEVTManager.m_pGxDatabaseConnected = Nothing
                    mfrmEVTManager.m_pWorkspace = Nothing
                    mfrmEVTManager.tvEFC.Nodes.Clear()
                    mfrmEVTManager.menuAddNew.Enabled = False
                    mfrmEVTManager.menuDeleteMain.Enabled = False
                End If


            End If

        Catch ex As System.Runtime.InteropServices.COMException
            showErrorMessage(True, ex, "COM Error.")
        Catch ex As Exception
            showErrorMessage(True, ex, "HEM Error")
        End Try
    End Sub

End Class
