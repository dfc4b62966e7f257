' Holds the shared state of an ArcMap add-in in one module: open form references, editing and
' source-feature-ID state, metadata session tables, and options read from an XML configuration
' file. Options backed by a string field load lazily: an empty field makes the getter call
' ReadConfigProperties. ReadConfigProperties first runs GetConfigfileLocation to pick the file,
' which is either a per-user copy under ApplicationData\HEM or the copy beside the assembly. It
' then reads each key through GetHEMConfigByKey and stores the result through the property
' setters. SetHEMConfigByKey writes a value back, CalcInputValueToRow turns typed text into field
' values, and RemoveIDFromFeat2Meta deletes feature-to-metadata rows during a metadata session.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.EditorExt
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.GeoDatabaseUI

Imports System.Xml
Imports System.IO
Imports System.Runtime.InteropServices

Partial Public Module mdlShared
    'The two HEM metadata configs can be used as 
    ' global vars instead of going to the xml file each time. 
    Private Const c_sFeat2Meta As String = "HEMFeatureToMetadata"
    Private Const c_sMetadata As String = "HEMMetadata"
    Private Const c_sSrcCite As String = "HEMSourceCitation"
    Private Const c_sMetaIDs As String = "HEMMetadataIDs"


    ''' <summary>
    ''' Form and user-control references are kept at module level so any code in the add-in can
    ''' reach the same instance; nothing in this module creates or disposes them.
    ''' </summary>
    Friend m_frmImportQC As frmImportToEventsQC = Nothing
    Friend mfrmEVTManager As frmEventTableManager
    Friend m_frmEvtSync As frmSyncEvents
    Friend m_frmRepairCont As frmRepairCont
    Friend m_frmSyncQC As frmQAQC
    Friend m_frmMetaSelSess As frmMetaSelSess
    Public mUCEditTask As ucEditTask
    Public mUCEditTarget As ucEditTarget
    Public m_EvtFCCollection As Collection
    Friend m_blnReachSMDateTableErrorShown As Boolean
    Friend m_HEMDict As clsHEMObjectsDict

    ''' <summary>
    ''' Name of the field that receives the source feature ID; empty until some caller assigns
    ''' SrcFeatIDFieldName.
    ''' </summary>
    Private m_sSrcFeatIDFieldName As String = ""

    'So we need to know if user cancels at any point 
    ' during the setting of SourceFeatureID.
    Private m_bSrcFeatIDCanceled As Boolean = False

    Private m_sNewHEMID As String = ""
    Private m_pApp As IApplication

    ''' <summary>
    ''' Created eagerly, so ResetSelectableLayerArray returns a usable empty IArray before any
    ''' caller assigns one.
    ''' </summary>
    Private m_pResetSelArray As IArray = New ESRI.ArcGIS.esriSystem.ArrayClass

    Private m_sPrevTarget As String = ""
    Private m_pLinkColl As Collection
    Private m_pReachColl As Collection
    Private m_pStartLineFlag As clsEMFlag  'Used for creating new link from stops
    Private m_pEndLineFlag As clsEMFlag  'Also used for creating line from stops
    Public m_Candidate As clsCandidate
    Public m_CandidateEvtSelect As clsCandidate
    Public m_MultiSelColl As Collection
    Public m_pCandArray As IArray
    Private m_pPreviewPolyline As IPolyline
    Private m_pRouteWS As IWorkspace
    Private m_pSrcFeatIDSet As Boolean
    Private m_pCalcSrcFeatID As Boolean  'Source feature id set via add-in code.
    Private m_pSrcFeatID As String = ""
    Private m_pSrcFeatIDInputType As String
    Private m_pSrcFeatIDGxObj As IGxObject
    Private m_pSrcFeatIDInputName As String
    Private m_pSrcFeatWSPath As String

    ''' <summary>
    ''' Holds IFeature items, as the comment on the field says; NewHemFeatArray exposes it without
    ''' copying, so callers share the same array.
    ''' </summary>
    Private m_pNewHEMFeatArray As IArray '(IFeature)
    Private m_pNewHEMFeat As IObject

    'These vars are used to track completion
    '  of Area Event Point features after being defined and
    '  used for selecting target area features in SEM.
    Private m_bSelAreaEvt As Boolean = False
    Private m_pOrigAreaFeat As IFeature
    Private m_pWBGeom As IGeometry
    Private m_pGeomType As esriGeometryType
    Private m_pUpdateAreaEvtFC As IFeatureClass
    ''' <summary>
    ''' Unlike the fields below it, this one starts as Nothing rather than "". In Visual Basic,
    ''' Nothing compares equal to "", so the lazy-load test in MetadataUseDefaultContInfo still
    ''' fires on first use.
    ''' </summary>
    Private m_sUseDefContInfo As String
    ''' <summary>
    ''' Each string field here stores either "" (meaning not yet loaded) or the value read from the
    ''' config file. The Boolean-backed ones hold the result of Boolean.ToString, "True" or "False",
    ''' which Boolean.Parse in the getters reads back.
    ''' </summary>
    Private m_sValidateAreaEvts As String = ""
    Private m_sDrawHEMElems As String = ""
    Private m_sAllowNullRch As String = ""
    Private m_sMetaAutoStart As String = ""
    Private m_sMetaReqFields As String = ""
    Private m_sConfigFile As String = ""
    Private m_sToggleSrcFtr As String = ""
    Private m_bUseDefaultConfig As Boolean = False
    Private m_sRouteLocationCandidateOpt As String = ""
    Private m_sRouteLocationSuppMtd As String = ""

    Private m_pSketchPoint As IPoint
    Private m_pMeasureStartX As Double
    Private m_pMeasureStartY As Double
    ''' <summary>
    ''' Not lazily loaded: RouteLocationRound stays False until ReadConfigProperties has run,
    ''' triggered either by another property's getter or by an explicit call.
    ''' </summary>
    Private m_bRouteLocationRound As Boolean = False
    Private m_sConfigKey As String
    ''' <summary>
    ''' Flag and keyword pair exposed through ConfigKeySet and ConfigKeyword; nothing in this module
    ''' reads them.
    ''' </summary>
    Private m_bConfigSet As Boolean = False
    Public m_pEditWksp As IWorkspace
    Private m_bSketchDotOnRoute As Boolean

    Private m_pShiftPressed As Boolean
    Private m_bSuppressOutputReport As Boolean = False
    Private m_bUpdCompFeat As Boolean = False
    Private m_bSyncQCOn As Boolean = False
    Private m_bImportQCOn As Boolean = False
    Private m_bMetaSessON As Boolean = False
    'These 7 vars are used for the metadata session object.
    Private m_lDuuIDArray As New ArrayList
    Private m_sMetaProcIDArray As New ArrayList
    Private m_bMetaSessRow As IRow
    Private m_pMetaIDTab As ITable
    Private m_pFeat2MetaTab As ITable
    Private m_pSrcCiteTab As ITable
    Private m_pMetaTab As ITable
#Region "Variable Properties"
    ''' <summary>
    ''' The getter loads all options on first use. If ReadConfigProperties exits or fails before it
    ''' assigns this option, the field stays "" and Boolean.Parse("") throws a FormatException to
    ''' the caller. A later get then retries the whole load.
    ''' </summary>
    Public Property AllowNullBlankReach() As Boolean
        Get
            If m_sAllowNullRch = "" Then Call ReadConfigProperties()
            Return Boolean.Parse(m_sAllowNullRch)
        End Get
        Set(ByVal value As Boolean)
            m_sAllowNullRch = value.ToString
        End Set
    End Property
    Public Property DrawHEMElements() As Boolean
        Get
            If m_sDrawHEMElems = "" Then Call ReadConfigProperties()
            Return Boolean.Parse(m_sDrawHEMElems)
        End Get
        Set(ByVal value As Boolean)
            m_sDrawHEMElems = value.ToString
        End Set
    End Property

    Public Property ValidateAreaEvents() As Boolean
        Get
            If m_sValidateAreaEvts = "" Then Call ReadConfigProperties()
            Return Boolean.Parse(m_sValidateAreaEvts)
        End Get
        Set(ByVal value As Boolean)
            m_sValidateAreaEvts = value.ToString
        End Set
    End Property
    ''' <summary>
    ''' Same lazy pattern: a set stores "True" or "False" in memory only and does not write to the
    ''' config file; SetHEMConfigByKey does that separately.
    ''' </summary>
    Public Property ToggleSrcFtrAutoStart() As Boolean
        Get
            If m_sToggleSrcFtr = "" Then Call ReadConfigProperties()
            Return Boolean.Parse(m_sToggleSrcFtr)
        End Get
        Set(ByVal value As Boolean)
            m_sToggleSrcFtr = value.ToString
        End Set
    End Property

    Public Property MetadataAutoStart() As Boolean
        Get
            If m_sMetaAutoStart = "" Then Call ReadConfigProperties()
            Return Boolean.Parse(m_sMetaAutoStart)
        End Get
        Set(ByVal value As Boolean)
            m_sMetaAutoStart = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Because "" is also the not-loaded marker, a config value that is itself empty makes every
    ''' get re-run ReadConfigProperties and reload the file.
    ''' </summary>
    Public Property MetadataReqFields() As String
        Get
            If m_sMetaReqFields = "" Then Call ReadConfigProperties()
            Return m_sMetaReqFields
        End Get
        Set(ByVal value As String)
            m_sMetaReqFields = value
        End Set
    End Property

    ''' <summary>
    ''' Same as MetadataReqFields: an empty stored option is indistinguishable from an unloaded one,
    ''' so each get re-reads the whole configuration.
    ''' </summary>
    Public Property RouteLocationCandidateOpt() As String
        Get
            If m_sRouteLocationCandidateOpt = "" Then Call ReadConfigProperties()
            Return m_sRouteLocationCandidateOpt
        End Get
        Set(ByVal value As String)
            m_sRouteLocationCandidateOpt = value
        End Set
    End Property

    Public Property RouteLocationSuppMtd() As String
        Get
            If m_sRouteLocationSuppMtd = "" Then Call ReadConfigProperties()
            Return m_sRouteLocationSuppMtd
        End Get
        Set(ByVal value As String)
            m_sRouteLocationSuppMtd = value
        End Set
    End Property

    ''' <summary>
    ''' Plain backing field with no lazy load, unlike the string-backed options above; see the note
    ''' on m_bRouteLocationRound.
    ''' </summary>
    Public Property RouteLocationRound() As Boolean
        Get
            Return m_bRouteLocationRound
        End Get
        Set(ByVal value As Boolean)
            m_bRouteLocationRound = value
        End Set
    End Property

    Public Property UpdateWholeReachFeature() As Boolean
        Get
            Return m_bUpdCompFeat
        End Get
        Set(ByVal Value As Boolean)
            m_bUpdCompFeat = Value
        End Set
    End Property

    Public Property SuppressOutputReports() As Boolean
        Get
            Return m_bSuppressOutputReport
        End Get
        Set(ByVal Value As Boolean)
            m_bSuppressOutputReport = Value
        End Set
    End Property

    Public Property SyncQCIsOn() As Boolean
        Get
            Return m_bSyncQCOn
        End Get
        Set(ByVal value As Boolean)
            m_bSyncQCOn = value
        End Set
    End Property
    Public Property ImportQCIsOn() As Boolean
        Get
            Return m_bImportQCOn
        End Get
        Set(ByVal value As Boolean)
            m_bImportQCOn = value
        End Set
    End Property

    'The HEMFeatureMetadata, HEMSourceCitation and
    '  HEMMetadataIDs tables are set in mdxAM.
    Public Property MetaIDTab() As ITable
        Get
            Return m_pMetaIDTab
        End Get
        Set(ByVal value As ITable)
            m_pMetaIDTab = value
        End Set
    End Property

    Public Property MetadataTab() As ITable
        Get
            Return m_pMetaTab
        End Get
        Set(ByVal value As ITable)
            m_pMetaTab = value
        End Set
    End Property

    Public Property SrcCiteTab() As ITable
        Get
            Return m_pSrcCiteTab
        End Get
        Set(ByVal value As ITable)
            m_pSrcCiteTab = value
        End Set
    End Property

    Public Property Feat2MetaTab() As ITable
        Get
            Return m_pFeat2MetaTab
        End Get
        Set(ByVal value As ITable)
            m_pFeat2MetaTab = value
        End Set
    End Property

    Public Property CurrentMetaProcIDList() As ArrayList
        Get
            Return m_sMetaProcIDArray
        End Get
        Set(ByVal value As ArrayList)
            m_sMetaProcIDArray = value
        End Set
    End Property

    Public Property CurrentDuuIDList() As ArrayList
        Get
            Return m_lDuuIDArray
        End Get
        Set(ByVal value As ArrayList)
            m_lDuuIDArray = value
        End Set
    End Property

    Public Property MetadataSessRow() As IRow
        Get
            Return m_bMetaSessRow
        End Get
        Set(ByVal Value As IRow)
            m_bMetaSessRow = Value
        End Set
    End Property

    ''' <summary>
    ''' RemoveIDFromFeat2Meta checks this flag before deleting anything, so it must be True for that
    ''' method to act.
    ''' </summary>
    Public Property MetadataSessionON() As Boolean
        Get
            Return m_bMetaSessON
        End Get
        Set(ByVal Value As Boolean)
            m_bMetaSessON = Value
        End Set
    End Property

    Public Property ConfigKeyword() As String
        Get
            Return m_sConfigKey
        End Get
        Set(ByVal value As String)
            m_sConfigKey = value
        End Set
    End Property

    Public Property ConfigKeySet() As Boolean
        Get
            Return m_bConfigSet
        End Get
        Set(ByVal value As Boolean)
            m_bConfigSet = value
        End Set
    End Property

    Public Property NewHemFeatArray() As IArray '(Of IFeature)
        Get
            Return m_pNewHEMFeatArray
        End Get
        Set(ByVal Value As IArray)
            m_pNewHEMFeatArray = Value
        End Set
    End Property

    Public Property NewHEMFeat() As IObject
        Get
            Return m_pNewHEMFeat
        End Get
        Set(ByVal Value As IObject)
            m_pNewHEMFeat = Value
        End Set
    End Property

    Public Property NewHEMID() As String
        Get
            Return m_sNewHEMID
        End Get
        Set(ByVal Value As String)
            m_sNewHEMID = Value
        End Set
    End Property

    Public Property EditWorkspace() As IWorkspace
        Get
            Return m_pEditWksp
        End Get
        Set(ByVal value As IWorkspace)
            m_pEditWksp = value
        End Set
    End Property
    Public Property PreviewPolyline() As IPolyline
        Get
            Return m_pPreviewPolyline
        End Get
        Set(ByVal Value As IPolyline)
            m_pPreviewPolyline = Value
        End Set
    End Property
    Public Property EndLineFlag() As clsEMFlag
        Get
            Return m_pEndLineFlag
        End Get
        Set(ByVal Value As clsEMFlag)
            m_pEndLineFlag = Value
        End Set
    End Property

    Public Property SrcFeatIDWSPath() As String
        Get
            Return m_pSrcFeatWSPath
        End Get
        Set(ByVal Value As String)
            m_pSrcFeatWSPath = Value
        End Set
    End Property
    Public Property SrcFeatIDInputName() As String
        Get
            Return m_pSrcFeatIDInputName
        End Get
        Set(ByVal Value As String)
            m_pSrcFeatIDInputName = Value
        End Set
    End Property

    Public Property SrcFeatIDGxObj() As IGxObject
        Get
            Return m_pSrcFeatIDGxObj
        End Get
        Set(ByVal Value As IGxObject)
            m_pSrcFeatIDGxObj = Value
        End Set
    End Property
    Public Property SrcFeatIDInputType() As String
        Get
            Return m_pSrcFeatIDInputType
        End Get
        Set(ByVal Value As String)
            m_pSrcFeatIDInputType = Value
        End Set
    End Property
    Public Property SrcFeatID() As String
        Get
            Return m_pSrcFeatID
        End Get
        Set(ByVal Value As String)
            m_pSrcFeatID = Value
        End Set
    End Property

    Public Property SrcFeatIdIsSet() As Boolean
        Get
            Return m_pSrcFeatIDSet
        End Get
        Set(ByVal Value As Boolean)
            m_pSrcFeatIDSet = Value
        End Set
    End Property

    Public Property SrcFeatIDCancel() As Boolean
        Get
            Return m_bSrcFeatIDCanceled
        End Get
        Set(ByVal Value As Boolean)
            m_bSrcFeatIDCanceled = Value
        End Set
    End Property

    Public Property SrcFeatIDFieldName() As String
        Get
            Return m_sSrcFeatIDFieldName
        End Get
        Set(ByVal Value As String)
            m_sSrcFeatIDFieldName = Value
        End Set
    End Property

    Public Property CalcSrcFeatID() As Boolean
        Get
            Return m_pCalcSrcFeatID
        End Get
        Set(ByVal Value As Boolean)
            m_pCalcSrcFeatID = Value
        End Set
    End Property

    Public Property RouteWorkspace() As IWorkspace
        Get
            Return m_pRouteWS
        End Get
        Set(ByVal Value As IWorkspace)
            m_pRouteWS = Value
        End Set
    End Property

    Public Property GetFinalLinkColl() As Collection
        Get
            Return m_pLinkColl
        End Get
        Set(ByVal Value As Collection)
            m_pLinkColl = Value
        End Set
    End Property

    Public Property GetFinalReachColl() As Collection
        Get
            Return m_pReachColl
        End Get
        Set(ByVal Value As Collection)
            m_pReachColl = Value
        End Set
    End Property

    Public Property GetHEMApp() As IApplication
        Get
            Return m_pApp
        End Get
        Set(ByVal Value As IApplication)
            m_pApp = Value
        End Set
    End Property

    Public Property StartLineFlag() As clsEMFlag
        Get
            Return m_pStartLineFlag
        End Get
        Set(ByVal Value As clsEMFlag)
            m_pStartLineFlag = Value
        End Set
    End Property
    Public Property MeasureStartX() As Double
        Get
            Return m_pMeasureStartX
        End Get
        Set(ByVal Value As Double)
            m_pMeasureStartX = Value
        End Set
    End Property
    Public Property MeasureStartY() As Double
        Get
            Return m_pMeasureStartY
        End Get
        Set(ByVal Value As Double)
            m_pMeasureStartY = Value
        End Set
    End Property
    Public Property SelEventComplete() As Boolean
        Get
            Return m_bSelAreaEvt
        End Get
        Set(ByVal Value As Boolean)
            m_bSelAreaEvt = Value
        End Set
    End Property

    Public Property SelWBGeom() As IGeometry
        Get
            Return m_pWBGeom
        End Get
        Set(ByVal Value As IGeometry)
            m_pWBGeom = Value
        End Set
    End Property

    Public Property CurrTargetShapeType() As esriGeometryType
        Get
            Return m_pGeomType
        End Get
        Set(ByVal Value As esriGeometryType)
            m_pGeomType = Value
        End Set
    End Property


    ''' <summary>
    ''' Private, so only code inside this module can replace the array; it starts as the empty array
    ''' created with m_pResetSelArray.
    ''' </summary>
    Private Property ResetSelectableLayerArray() As IArray '(Of ILayer)
        Get
            Return m_pResetSelArray
        End Get
        Set(ByVal Value As IArray)
            m_pResetSelArray = Value
        End Set
    End Property

    Public Property PreviousTarget() As String
        Get
            Return m_sPrevTarget
        End Get
        Set(ByVal Value As String)
            m_sPrevTarget = Value
        End Set
    End Property

    Public Property ChangeWaterbody() As Boolean
        Get
            Return m_bChgWB
        End Get
        Set(ByVal Value As Boolean)
            m_bChgWB = Value
        End Set
    End Property

    ''' <summary>
    ''' Declaring the field after its property is allowed because module members are not order
    ''' dependent.
    ''' </summary>
    Private m_bChgWB As Boolean = False

    Public Property UpdateAreaEventClass() As IFeatureClass
        Get
            Return m_pUpdateAreaEvtFC
        End Get
        Set(ByVal Value As IFeatureClass)
            m_pUpdateAreaEvtFC = Value
        End Set
    End Property

    ''' <summary>
    ''' Lazy like the other string-backed options; ReadConfigProperties assigns this one first, so
    ''' it is the most likely to be set when a later key fails.
    ''' </summary>
    Public Property MetadataUseDefaultContInfo() As Boolean
        Get
            If m_sUseDefContInfo = "" Then Call ReadConfigProperties()
            Return Boolean.Parse(m_sUseDefContInfo)
        End Get
        Set(ByVal Value As Boolean)
            m_sUseDefContInfo = Value.ToString
        End Set
    End Property

    'Since we are adding a config key to HEMConfig, we 
    ' need to get it's location. The config location 
    ' is flexible: by default it is stored in the user's
    ' Application Data folder.
    '   UseDefaultConfig: whether to look for HEMConfig.xml
    '       in same folder as HEM.dll.
    '   Config File: The location of the Config file.
    Public Property UseDefaultConfig() As Boolean
        Get
            Return m_bUseDefaultConfig
        End Get
        Set(ByVal Value As Boolean)
            m_bUseDefaultConfig = Value
        End Set
    End Property
    ''' <summary>
    ''' When UseDefaultConfig is True, the getter ignores m_sConfigFile and returns the copy beside
    ''' the assembly. For example, if the assembly folder is C:\App, it returns
    ''' C:\App\HEMConfig.xml. The setter always stores its value, so a stored path comes back into
    ''' effect as soon as UseDefaultConfig becomes False.
    ''' </summary>
    Public Property HEMConfigFile() As String
        Get
            If UseDefaultConfig Then
                Try
                    Dim sAppPath As String = ""
                    sAppPath = My.Application.Info.DirectoryPath
                    Return sAppPath & "\HEMConfig.xml"
                Catch ex As Exception
                    Return ""
                End Try
            Else
                Return m_sConfigFile
            End If
        End Get
        Set(ByVal value As String)
            m_sConfigFile = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Decides which config file is used and returns whether one is usable. A writable per-user
    ''' file gives True with UseDefaultConfig False. A per-user file that cannot be made writable
    ''' gives True with UseDefaultConfig True. A failed copy gives True only if the default file
    ''' exists.
    ''' </summary>
    Public Function GetConfigfileLocation() As Boolean
        Try
            Dim sUserPath As String = ""
            sUserPath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

            'In XP this is C:\Documents and Settings\username\Application Data
            ' Rather than try to save HEM folder to Program Files with messy permissions,
            ' look for  HEM folder in either App Data directly. Note: This is different
            ' than standard ESRI systems.
            If Not Directory.Exists(sUserPath & "\HEM") Then
                Try
                    Directory.CreateDirectory(sUserPath & "\HEM")
                Catch ex As Exception
                    Return False
                End Try
            End If
            'This code only executes if a USB key is used. In most uses, the Configfile
            '    value is set in the SetupHEM function.
            HEMConfigFile = sUserPath & "\HEM\HEMConfig.xml"

            ' If the folder is still missing here, control reaches the end of the function and it
            ' returns False, the default for a Boolean function.
            If Directory.Exists(sUserPath & "\HEM") Then
                If Not System.IO.File.Exists(sUserPath & "\HEM\HEMConfig.xml") Then
                    'copy file here.
                    UseDefaultConfig = False
                    If CopyHEMConfigFile() Then
                        UseDefaultConfig = False
                        Dim fi As New System.IO.FileInfo(sUserPath & "\HEM\HEMConfig.xml")
                        ' A file copied from a read-only source keeps the read-only attribute, so
                        ' it is cleared here to let SetHEMConfigByKey save later.
                        If fi.IsReadOnly = True Then
                            'Clear read-only so that HEMConfig.xml is writable
                            Try
                                fi.IsReadOnly = False
                            Catch ex As Exception
                                ' Falls back to the default file and still returns True, so
                                ' reading continues while SetHEMConfigByKey refuses changes.
                                UseDefaultConfig = True
                                MsgBox("Cannot change HEMConfig.xml to read/write. You will not be able to change options while this file is read-only." &
                                       "File: " & sUserPath & "\HEM\HEMConfig.xml", MsgBoxStyle.Information, "HEM: Config File")
                                Return True
                            End Try
                        End If
                        Return True
                    Else
                        ' CopyHEMConfigFile may have stored the default path or "" in
                        ' m_sConfigFile; with UseDefaultConfig True the getter ignores that value.
                        UseDefaultConfig = True
                        If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\HEMConfig.xml") Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                Else
                    ' The per-user file already exists, so it is reused as is and is never
                    ' overwritten by the default copy.
                    Dim fi As New System.IO.FileInfo(sUserPath & "\HEM\HEMConfig.xml")
                    If fi.IsReadOnly = True Then
                        'Clear read-only so that HEMConfig.xml is writable
                        Try
                            fi.IsReadOnly = False
                        Catch ex As Exception
                            UseDefaultConfig = True
                            MsgBox("Cannot change HEMConfig.xml to read/write. You will not be able to change options while this file is read-only." &
                                   "File: " & sUserPath & "\HEM\HEMConfig.xml", MsgBoxStyle.Information, "HEM: Config File")
                            Return True
                        End Try
                    End If
                    UseDefaultConfig = False
                    Return True
                End If
            End If
        Catch ex As Exception
            ' Clearing the path matters only while UseDefaultConfig is False; otherwise the getter
            ' still returns the default path.
            HEMConfigFile = ""
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Copies the default file over the current HEMConfigFile target, overwriting it. On a copy
    ''' failure the stored path is redirected to the default file. If the default file is missing,
    ''' the stored path is cleared. Both failure cases return False.
    ''' </summary>
    Public Function CopyHEMConfigFile() As Boolean
        Try
            Dim sAppPath As String = ""
            sAppPath = My.Application.Info.DirectoryPath
            If System.IO.File.Exists(sAppPath & "\HEMConfig.xml") Then
                Try
                    System.IO.File.Copy(sAppPath & "\HEMConfig.xml", HEMConfigFile, True)
                    Return True
                Catch ex As Exception
                    HEMConfigFile = sAppPath & "\HEMConfig.xml"
                    Return False
                End Try
            Else
                HEMConfigFile = ""
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Loads the file again on every call, so each read reflects edits made on disk. The XPath
    ''' matches the key element at any depth below HEMConfig, using the enum member name. For
    ''' example, HEMConfig.RouteLocationRound becomes "//HEMConfig//RouteLocationRound". Any
    ''' exception returns "".
    ''' </summary>
    Public Function GetHEMConfigByKey(ByVal sKey As HEMConfig) As String
        Try

            '**NOTE*** This function gets a value from the HEMConfig.xml file
            ' so that the file location isn't needed in each function
            ' with a lot of manual XML writing/reading.
            'If HEMConfig file has been moved off-location then user will
            ' have to reset in Config Options.
            Dim sFile As String = HEMConfigFile
            ' A missing file shows a message and returns "". In ReadConfigProperties, that "" then
            ' makes CBool throw.
            If Not File.Exists(sFile) Then
                '**alert the user here to the lack of config file.
                MsgBox("HEM Configuration file not found: " & sFile, , )
                GetHEMConfigByKey = ""
                Exit Function
            End If

            'function to read the config file and open node the user enters with
            Dim xDoc As New XmlDocument()
            xDoc.Load(sFile)
            Dim xNode As XmlNode = xDoc.SelectSingleNode("//HEMConfig//" & sKey.ToString)

            ' A key absent from the user's file is filled in from the default file beside the
            ' assembly. If the default file lacks the key too, xFormerNode is Nothing and the
            ' resulting exception returns "".
            If xNode Is Nothing Then
                '***NOTE*** This handles the case where the HEMConfig.xml
                '  is missing the new element. This can happen if the user
                '  has used an older version of the xml file when a new crop
                '  or other key is added. In this case we will create a new 
                '  element based on the one of the created files.
                Dim sNewFilePath As String = My.Application.Info.DirectoryPath & "\HEMConfig.xml"
                Dim xNewXDoc As New XmlDocument
                xNewXDoc.Load(sNewFilePath)
                Dim xFormerNode As XmlNode = Nothing
                xFormerNode = xNewXDoc.SelectSingleNode("//HEMConfig//" & sKey.ToString)

                ' create new element and add to the root in document
                Dim nodeRoot As XmlNode = xDoc.DocumentElement
                Dim newElem As XmlElement
                newElem = xDoc.CreateElement(sKey.ToString)
                newElem.InnerText = xFormerNode.InnerText
                ' The new element goes directly under the document root, so the re-select on the
                ' next lines finds it only when that root element is HEMConfig.
                nodeRoot.AppendChild(newElem)

                ' The repaired file is saved before the value is returned, so the next read of
                ' this key finds it without repeating the repair.
                xDoc.Save(sFile)
                xNode = xDoc.SelectSingleNode("//HEMConfig//" & sKey.ToString)

            End If
            GetHEMConfigByKey = xNode.InnerText.ToString
        Catch ex As Exception
            GetHEMConfigByKey = ""
        End Try
    End Function

    ''' <summary>
    ''' Refuses to write while the default file is in use. A key not found in the file is left
    ''' unchanged, yet the document is still saved, so no error reaches the caller.
    ''' </summary>
    Public Sub SetHEMConfigByKey(ByVal sKey As HEMConfig, ByVal sValue As String)
        Try
            If UseDefaultConfig Then
                MsgBox("HEM is using the default HEMConfig.xml. This file is read-only.  " & vbNewLine & HEMConfigFile, MsgBoxStyle.Information, "HEM Configuration")
                Exit Sub
            End If
            Dim sFile As String = HEMConfigFile
            If Not File.Exists(sFile) Then
                '**alert the user here to the lack of config file.
                MsgBox("HEM Configuration file not found: " & sFile, , )
                Exit Sub
            End If
            Dim xDoc As New XmlDocument()
            xDoc.Load(sFile)
            'function to read the config file and set node the user enters with
            Dim xNode As XmlNode = xDoc.SelectSingleNode("//HEMConfig//" & sKey.ToString)
            If Not (xNode Is Nothing) Then
                xNode.InnerText() = sValue
            End If
            ' HEMConfigFile is read again here instead of using sFile; both give the same path
            ' unless the property changes between the two reads.
            xDoc.Save(HEMConfigFile)


            xDoc = Nothing
            xNode = Nothing
        Catch ex As Exception

            showErrorMessage(True, ex, "Error Setting HEM Configuration")

        End Try
    End Sub

    ''' <summary>
    ''' Calls GetConfigfileLocation first on every run, which may create the per-user folder or copy
    ''' the file. Each key read reloads the XML, so one call loads the file up to ten times.
    ''' </summary>
    Public Sub ReadConfigProperties()
        Try
            ' On failure no option is assigned, so string-backed getters keep seeing "" and retry
            ' on every access.
            If GetConfigfileLocation() = False Then
                MsgBox("Error reading HEMConfig.xml file.", MsgBoxStyle.Information, "HEM Configuration")
                Exit Sub
            End If
            ' Keys are read in this order, and any CBool failure (for example on the empty string
            ' GetHEMConfigByKey returns after a read error) jumps to the Catch, which reports it.
            ' Every property assigned below the failing key then keeps its previous value, which
            ' may still be empty.
            MetadataUseDefaultContInfo = CBool(GetHEMConfigByKey(HEMConfig.MetadataUseDefaultContInfo))
            ' CBool accepts "True", "False" or numeric text such as "1". The setter then stores
            ' the result as "True" or "False", which Boolean.Parse in the getter can read.
            MetadataAutoStart = CBool(GetHEMConfigByKey(HEMConfig.MetadataAutoStart))
            MetadataReqFields = GetHEMConfigByKey(HEMConfig.MetadataRequiredFields)
            DrawHEMElements = CBool(GetHEMConfigByKey(HEMConfig.DrawHEMGraphics))
            ValidateAreaEvents = CBool(GetHEMConfigByKey(HEMConfig.AreaEventsValidate))
            AllowNullBlankReach = CBool(GetHEMConfigByKey(HEMConfig.AreaEventsAllowNullReachcode))
            ToggleSrcFtrAutoStart = CBool(GetHEMConfigByKey(HEMConfig.ToggleSrcFtrAutoStart))
            RouteLocationCandidateOpt = GetHEMConfigByKey(HEMConfig.RouteLocationCandidateOpt)
            RouteLocationSuppMtd = GetHEMConfigByKey(HEMConfig.RouteLocationSuppMtd)
            RouteLocationRound = CBool(GetHEMConfigByKey(HEMConfig.RouteLocationRound))
        Catch ex As Exception
            showErrorMessage(True, ex, "Error Reading HEM Configuration")
        End Try

    End Sub
    'Returns value in the X row position based on the existing value
    ' in the cell, with new value only replacing if it makes sense.
    'i.e. a numeric field, a null entry, non-numeric text
    ' to replace the null. If user enters blank and Data is Null, 
    ' return vbNullString. Well, 0 and vbNullString are the same.
    Public Sub CalcInputValueToRow(ByVal pRow As IRow, _
                                    ByVal x As Integer, _
                                    ByVal sInput As String)
        ' Sets field x of the row in memory only; it never calls Store, so the caller must persist
        ' the row. Field types without a Case, such as short integers or GUIDs, are left
        ' unchanged.
        Try
            With pRow
                Select Case .Fields.Field(x).Type
                    Case esriFieldType.esriFieldTypeDouble
                        ' Blank or non-numeric text becomes DBNull. For example, " 12.5 " is
                        ' trimmed and stored as 12.5, and "abc" is stored as null.
                        If Trim(sInput) = "" Then
                            .Value(x) = DBNull.Value
                        ElseIf IsNumeric(Trim(sInput)) Then
                            '*****NOTE: ToDouble statement needed or 
                            'value is set to currency type. Blanks get set
                            ' to 0, not Double's method for vbNullString.
                            ' Legit DB Null conversion must be done beforehand.
                            .Value(x) = CDbl(Trim(sInput))
                        Else
                            .Value(x) = DBNull.Value
                        End If
                    Case esriFieldType.esriFieldTypeInteger
                        If Trim(sInput) = "" Then
                            .Value(x) = DBNull.Value
                        ElseIf IsNumeric(Trim(sInput)) Then
                            ' CInt rounds half to even, so "2.5" stores 2 and "3.5" stores 4.
                            ' Numeric text beyond the Integer range, such as "3000000000", throws
                            ' an OverflowException; the general Catch reports it and the field
                            ' keeps its old value.
                            .Value(x) = CInt(Trim(sInput))
                        Else
                            .Value(x) = DBNull.Value
                        End If
                    Case esriFieldType.esriFieldTypeDate
                        ' The input is not trimmed here. Blank text fails IsDate and becomes
                        ' DBNull.
                        If IsDate(sInput) Then
                            .Value(x) = CDate(sInput)
                        Else
                            .Value(x) = DBNull.Value
                        End If
                    Case esriFieldType.esriFieldTypeString
                        ' Only the exact text "NULL" counts as a null marker; "null" in lower case
                        ' is stored as the literal string.
                        If Trim(sInput) = "" Or Trim(sInput) = "NULL" Then
                            .Value(x) = DBNull.Value
                        Else
                            .Value(x) = Trim(sInput)
                        End If
                End Select
            End With
        Catch COMExcept As COMException
            showErrorMessage(True, COMExcept, "COM Error.")
        Catch ex As Exception

            showErrorMessage(True, ex, "HEM Error")
        Finally
        End Try
    End Sub


    '10/30/2014. Used to remove metadata collections
    ' for created reaches before they are added.
    ' this is messy in NHDPlus. Just getting things working.
    Public Sub RemoveIDFromFeat2Meta(ByVal lComID As Long)
        Dim lMetaID As Long = 0
        ' The filter is created before the Try block so that the Finally block can always release
        ' it.
        Dim pQFilt As IQueryFilter = New QueryFilter
        Try
            ' Does nothing unless a metadata session is on and Feat2MetaTab has been assigned.
            If MetadataSessionON Then
                If Not Feat2MetaTab Is Nothing Then
                    ' The ID is a Long, so it is concatenated without quotes. Every row whose
                    ' COMID matches is deleted, not just the first.
                    pQFilt.WhereClause = "COMID = " & lComID
                    Feat2MetaTab.DeleteSearchedRows(pQFilt)
                End If
            End If
        Catch COMExcept As COMException
            showErrorMessage(True, COMExcept, "COM Error.")
        Catch ex As Exception

            showErrorMessage(True, ex, "HEM Error")
        Finally
            pQFilt = Nothing
        End Try
    End Sub

End Module
